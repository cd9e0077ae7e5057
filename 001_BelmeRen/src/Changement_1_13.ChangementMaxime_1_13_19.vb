' Adds deactivation columns to AssoTacheSansPapier, then rewrites the selected-column text of
' three reports: BordereauEmetteur, BordereauPolice and BordereauPoliceAutre. Each column list
' goes to UpdateRapportTable.UpdateTable together with UpdateRapportCol.SelectColumns. The two
' Police lists are the same text, and the Emetteur list is a subset of it. In every list, text
' fields are trimmed and null-guarded so missing values read as empty strings. The money columns
' are SUM aggregates over O columns.
Partial Public Module Changement_1_13

    ''' <summary>
    ''' The column addition runs first and the three report updates follow, and no step reads the
    ''' result of another.
    ''' </summary>
    Private Sub ChangementMaxime_1_13_19()
        ' MySQL gives existing rows the Actif default of 1, so every row already present counts as
        ' active. DateDeactive and FKEmployerDeactive start out NULL.
        G_DBConnection.AddColumnToTable("AssoTacheSansPapier", "Actif", "ALTER TABLE `AssoTacheSansPapier`   
  ADD COLUMN `Actif` TINYINT(1) DEFAULT 1 NULL AFTER `UpdateDate`,
  ADD COLUMN `DateDeactive` DATETIME NULL AFTER `Actif`,
  ADD COLUMN `FKEmployerDeactive` INT(11) NULL AFTER `DateDeactive`;", True, "DATABASE()")

        ' This list starts with C.Rue and has none of the CD, CL, EP, FI or S columns that the
        ' Police lists add. AdressChantier joins the parts with spaces and then collapses a double
        ' space: Rue '12 Main', App NULL, Province 'QC' and CodePostal 'H1A 1A1' give '12 Main  QC
        ' H1A 1A1', then '12 Main QC H1A 1A1'. Prime removes the Flex percentage: Prime 1100 with
        ' Flex 10 gives ROUND(1100/1.10) = 1000. Total equals MontantBrut + MontantTaxe + Frais.
        UpdateRapportTable.UpdateTable("BordereauEmetteur", "C.`Rue`,
REPLACE(TRIM(CONCAT(TRIM(IFNULL(CC.`Rue`,'')),' ',TRIM(IFNULL(CC.App,'')),' ', TRIM(IFNULL(CC.Province,'')),' ', TRIM(IFNULL(CC.CodePostal,'')))),'  ',' ') AS AdressChantier,
TRIM(IFNULL(CC.`Rue`,'')) AS RueChantier,
TRIM(IFNULL(CC.App,'')) AS AppChantier,
TRIM(IFNULL(CC.CodePostal,'')) AS CodePostalChantier,
TRIM(IFNULL(CC.Province,'')) AS ProvinceChantier,
IFNULL(CA.`Display_EN`,'') AS AffectationEN,
IFNULL(CA.`Display_FR`,'') AS AffectationFR,
IFNULL(CT.`Display_EN`,'') AS TypeChantierEN,
IFNULL(CT.`Display_FR`,'') AS TypeChantierFR,
CONCAT(IFNULL(CM.`Display_EN`,''),IF(CM.`Fixed`,'',CONCAT(': ',CC.MaterielText))) AS MaterielTextEN,
CONCAT(IFNULL(CM.`Display_FR`,''),IF(CM.`Fixed`,'',CONCAT(': ',CC.MaterielText))) AS MaterielTextFR,
P.`NoPolice`, 
TRIM(CONCAT(TRIM(IFNULL(C.`Prenom`,'')), ' ', TRIM(IFNULL(C.`Nom`,'')))) AS Nom,
C.`Ville`,
C.`Province`,
C.`CodePostal`,
CP.`LimParSin`,
CP.`LimParYear`,
CP.`Franchise`,
CP.`NbRepresentant`,
CAST(P.`DateEffective` AS DATE) AS `DateEffective`,
CAST(P.`DateEcheance` AS DATE) AS `DateExpiration`,
(ROUND(CP.`Prime`/((100 + CP.Flex)/100),0)) AS Prime,
CP.`Flex`,
CP.`PrimeAnnuel`,
SUM(O.`MontantBrut`) AS MontantBrut,
SUM(O.`FDMontant` + O.Honoraire) AS `Frais`,
SUM(O.`MontantTaxe`) AS MontantTaxe,
SUM(O.`MontantBrut` + O.`MontantTaxe` + O.`Honoraire` + O.`FDMontant`) AS `Total`,
SUM(O.`MontantComiComp`) AS MontantComiComp,
SUM(O.`MontantBrut` - O.`MontantComiComp`) AS `PrimeNette`", UpdateRapportCol.SelectColumns)

        ' TypePol is 'A' only when FKMode is 1, and any other value, NULL included, yields 'D'.
        ' The MaterielText columns show the label alone when CM.Fixed is true; otherwise they
        ' append ': ' and CC.MaterielText. Financement falls back to an empty string when
        ' FI.ShortCode is NULL.
        UpdateRapportTable.UpdateTable("BordereauPolice", "CD.`NomMoyenFR`,
CD.`NomMoyenEN`,
IF(P.`FKMode` = 1,'A','D') AS TypePol,
CL.`DescCourtFR`,
CL.`DescCourtEN`,
TRIM(CONCAT(TRIM(IFNULL(EP.`PreNom`,'')), ' ', TRIM(IFNULL(EP.`Nom`,'')))) AS NomProd,
P.`FKFicheClient`,
P.`Solde`,
P.`PoliceNum`,
REPLACE(TRIM(CONCAT(TRIM(IFNULL(CC.`Rue`,'')),' ',TRIM(IFNULL(CC.App,'')),' ', TRIM(IFNULL(CC.Province,'')),' ', TRIM(IFNULL(CC.CodePostal,'')))),'  ',' ') AS AdressChantier,
TRIM(IFNULL(CC.`Rue`,'')) AS RueChantier,
TRIM(IFNULL(CC.App,'')) AS AppChantier,
TRIM(IFNULL(CC.CodePostal,'')) AS CodePostalChantier,
TRIM(IFNULL(CC.Province,'')) AS ProvinceChantier,
IFNULL(CA.`Display_EN`,'') AS AffectationEN,
IFNULL(CA.`Display_FR`,'') AS AffectationFR,
IFNULL(CT.`Display_EN`,'') AS TypeChantierEN,
IFNULL(CT.`Display_FR`,'') AS TypeChantierFR,
CONCAT(IFNULL(CM.`Display_EN`,''),IF(CM.`Fixed`,'',CONCAT(': ',CC.MaterielText))) AS MaterielTextEN,
CONCAT(IFNULL(CM.`Display_FR`,''),IF(CM.`Fixed`,'',CONCAT(': ',CC.MaterielText))) AS MaterielTextFR,
P.`NoPolice`, 
TRIM(CONCAT(TRIM(IFNULL(C.`Prenom`,'')), ' ', TRIM(IFNULL(C.`Nom`,'')))) AS Nom,
C.`Rue`,
C.`Ville`,
C.`Province`,
C.`CodePostal`,
CP.`LimParSin`,
CP.`LimParYear`,
CP.`Franchise`,
CP.`NbRepresentant`,
CAST(P.`DateEffective` AS DATE) AS `DateEffective`,
CAST(P.`DateEcheance` AS DATE) AS `DateExpiration`,
(ROUND(CP.`Prime`/((100 + CP.Flex)/100),0)) AS Prime,
CP.`Flex`,
CP.`PrimeAnnuel`,
SUM(O.`MontantBrut`) AS MontantBrut,
SUM(O.`FDMontant` + O.Honoraire) AS `Frais`,
SUM(O.`MontantTaxe`) AS MontantTaxe,
SUM(O.`MontantBrut` + O.`MontantTaxe` + O.`Honoraire` + O.`FDMontant`) AS `Total`,
SUM(O.`MontantComiComp`) AS MontantComiComp,
SUM(O.`MontantBrut` - O.`MontantComiComp`) AS `PrimeNette`,
IFNULL(FI.ShortCode,'') AS Financement,
CP.`CDPSF`,
S.NomLongFR AS NomSucc", UpdateRapportCol.SelectColumns)

        ' The column text matches BordereauPolice character for character, so both reports select
        ' the same columns and edits must be made to both.
        UpdateRapportTable.UpdateTable("BordereauPoliceAutre", "CD.`NomMoyenFR`,
CD.`NomMoyenEN`,
IF(P.`FKMode` = 1,'A','D') AS TypePol,
CL.`DescCourtFR`,
CL.`DescCourtEN`,
TRIM(CONCAT(TRIM(IFNULL(EP.`PreNom`,'')), ' ', TRIM(IFNULL(EP.`Nom`,'')))) AS NomProd,
P.`FKFicheClient`,
P.`Solde`,
P.`PoliceNum`,
REPLACE(TRIM(CONCAT(TRIM(IFNULL(CC.`Rue`,'')),' ',TRIM(IFNULL(CC.App,'')),' ', TRIM(IFNULL(CC.Province,'')),' ', TRIM(IFNULL(CC.CodePostal,'')))),'  ',' ') AS AdressChantier,
TRIM(IFNULL(CC.`Rue`,'')) AS RueChantier,
TRIM(IFNULL(CC.App,'')) AS AppChantier,
TRIM(IFNULL(CC.CodePostal,'')) AS CodePostalChantier,
TRIM(IFNULL(CC.Province,'')) AS ProvinceChantier,
IFNULL(CA.`Display_EN`,'') AS AffectationEN,
IFNULL(CA.`Display_FR`,'') AS AffectationFR,
IFNULL(CT.`Display_EN`,'') AS TypeChantierEN,
IFNULL(CT.`Display_FR`,'') AS TypeChantierFR,
CONCAT(IFNULL(CM.`Display_EN`,''),IF(CM.`Fixed`,'',CONCAT(': ',CC.MaterielText))) AS MaterielTextEN,
CONCAT(IFNULL(CM.`Display_FR`,''),IF(CM.`Fixed`,'',CONCAT(': ',CC.MaterielText))) AS MaterielTextFR,
P.`NoPolice`, 
TRIM(CONCAT(TRIM(IFNULL(C.`Prenom`,'')), ' ', TRIM(IFNULL(C.`Nom`,'')))) AS Nom,
C.`Rue`,
C.`Ville`,
C.`Province`,
C.`CodePostal`,
CP.`LimParSin`,
CP.`LimParYear`,
CP.`Franchise`,
CP.`NbRepresentant`,
CAST(P.`DateEffective` AS DATE) AS `DateEffective`,
CAST(P.`DateEcheance` AS DATE) AS `DateExpiration`,
(ROUND(CP.`Prime`/((100 + CP.Flex)/100),0)) AS Prime,
CP.`Flex`,
CP.`PrimeAnnuel`,
SUM(O.`MontantBrut`) AS MontantBrut,
SUM(O.`FDMontant` + O.Honoraire) AS `Frais`,
SUM(O.`MontantTaxe`) AS MontantTaxe,
SUM(O.`MontantBrut` + O.`MontantTaxe` + O.`Honoraire` + O.`FDMontant`) AS `Total`,
SUM(O.`MontantComiComp`) AS MontantComiComp,
SUM(O.`MontantBrut` - O.`MontantComiComp`) AS `PrimeNette`,
IFNULL(FI.ShortCode,'') AS Financement,
CP.`CDPSF`,
S.NomLongFR AS NomSucc", UpdateRapportCol.SelectColumns)
    End Sub

End Module
