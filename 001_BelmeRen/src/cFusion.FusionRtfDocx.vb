Imports EvrorenPDF = PdfSharp.Pdf
Imports DocumentFormat.OpenXml
Imports Xceed.Words.NET
Imports System.IO
Imports System.Text.RegularExpressions


Partial Public Class cFusion

    ''' <summary>
    ''' Returns only the column list of a SELECT, not a whole query. The caller has to supply the
    ''' FROM and JOIN clauses under the aliases P, SP, CL, CI, Cie, G, M, C, Sa_Cli, FC, S, DP and
    ''' PN, because every expression below refers to those aliases.
    ''' </summary>
    Private Shared Function GetChampDetailPol() As String
        ' The list mixes SUM and GROUP_CONCAT aggregates with plain columns, so each result row is
        ' an aggregate over its joined rows. A plain column takes one row's value for that group.
        ' In the date variants, suffix F is day, month, year with MoisTexte(...,0), and suffix A
        ' is month day, year with MoisTexte(...,1). The aliases map 0 to FR and 1 to EN, and the
        ' Min variants are the same text lowercased. Each phone subquery gathers the client's
        ' active, non-main numbers of one FKPhoneNumberType. P_MontantTotal keeps the total of the
        ' latest 'R' operation group by date and number, or '' when there is none.
        Return "`P`.`PKPolice`           AS `P_PKPolice`,
`P`.`PoliceNum`          AS `PoliceNumOrder`,
`P`.`PoliceNum`          AS `P_PoliceNum`,
`P`.`FKCabinet`          AS `P_FKCabinet`,
`P`.`FKSuccursales`      AS `P_FKSuccursales`,
`P`.`FKStatusPolice`     AS `P_FKStatusPolice`,
`P`.`FKFicheClient`      AS `P_FKFicheClient`,
`P`.`FKClasse`           AS `P_FKClasse`,
`P`.`FKGenre`            AS `P_FKGenre`,
`P`.`FKModule`           AS `P_FKModule`,
`P`.`FKClient`           AS `P_FKClient`,
`P`.`FKAssure`           AS `P_FKAssure`,
`P`.`FKEmployer`         AS `P_FKEmployer`,
`P`.`FKCie`              AS `P_FKCie`,
`P`.`DateEffective`      AS `P_DateEffective`,
`P`.`PWLien`             AS `P_PWLien`,
CONCAT(DATE_FORMAT(P.DateEffective,'%d'),' ',`MoisTexte`(P.DateEffective,0),' ',DATE_FORMAT(P.DateEffective, '%Y')) AS `P_DateEffectiveF`,
CONCAT(`MoisTexte`(P.DateEffective,1),' ',DATE_FORMAT(P.DateEffective,'%d'),', ',DATE_FORMAT(P.DateEffective, '%Y')) AS `P_DateEffectiveA`,
LOWER(CONCAT(DATE_FORMAT(P.DateEffective,'%d'),' ',`MoisTexte`(P.DateEffective,0),' ',DATE_FORMAT(P.DateEffective, '%Y'))) AS `P_DateEffectiveMinF`,
LOWER(CONCAT(`MoisTexte`(P.DateEffective,1),' ',DATE_FORMAT(P.DateEffective,'%d'),', ',DATE_FORMAT(P.DateEffective, '%Y'))) AS `P_DateEffectiveMinA`,
DAYOFMONTH(`P`.`DateEffective`) AS `P_DateEffectiveJour`,
CAST(`MoisTexte`(`P`.`DateEffective`,0) AS CHAR CHARSET utf8) AS `P_DateEffectiveMoisFR`,
`MoisTexte`(`P`.`DateEffective`,1)  AS `P_DateEffectiveMoisEN`,
YEAR(`P`.`DateEffective`) AS `P_DateEffectiveAnnee`,
`DateDlk`(`P`.`DateEffective`,0)  AS `P_DateEffectiveFR`,
`DateDlk`(`P`.`DateEffective`,1)  AS `P_DateEffectiveEN`,
LOWER(`DateDlk`(`P`.`DateEffective`,0))  AS `P_DateEffectiveMinFR`,
LOWER(`DateDlk`(`P`.`DateEffective`,1))  AS `P_DateEffectiveMinEN`,
`P`.`DateEcheance`       AS `P_DateEcheance`,
CONCAT(DATE_FORMAT(P.DateEcheance,'%d'),' ',`MoisTexte`(P.DateEcheance,0),' ',DATE_FORMAT(P.DateEcheance, '%Y')) AS `P_DateEcheanceF`,
CONCAT(`MoisTexte`(P.DateEcheance,1),' ',DATE_FORMAT(P.DateEcheance,'%d'),', ',DATE_FORMAT(P.DateEcheance, '%Y')) AS `P_DateEcheanceA`,
LOWER(CONCAT(DATE_FORMAT(P.DateEcheance,'%d'),' ',`MoisTexte`(P.DateEcheance,0),' ',DATE_FORMAT(P.DateEcheance, '%Y'))) AS `P_DateEcheanceMinF`,
LOWER(CONCAT(`MoisTexte`(P.DateEcheance,1),' ',DATE_FORMAT(P.DateEcheance,'%d'),', ',DATE_FORMAT(P.DateEcheance, '%Y'))) AS `P_DateEcheanceMinA`,
`DateDlk`(`P`.`DateEcheance`,0)  AS `P_DateEcheanceFR`,
`DateDlk`(`P`.`DateEcheance`,1)  AS `P_DateEcheanceEN`,
LOWER(`DateDlk`(`P`.`DateEcheance`,0))  AS `P_DateEcheanceMinFR`,
LOWER(`DateDlk`(`P`.`DateEcheance`,1))  AS `P_DateEcheanceMinEN`,
`P`.`DateCreation`       AS `P_DateCreation`,
`P`.`FKMode`             AS `P_FKMode`,
`P`.`Montant`            AS `P_Montant`,
SUM(ROUND(`P`.`PrimeTotal`,2))         AS `P_PrimeTotal`,
SUM(ROUND(`P`.`NonTaxable`,2))         AS `P_NonTaxable`,
SUM(`P`.`PrimeAnnuel`)        AS `P_PrimeAnnuel`,
SUM(ROUND(`P`.`Solde`,2))              AS `P_Solde`,
SUM(ROUND(`P`.`Taxe`,2))               AS `P_Taxe`,
ROUND(`P`.`TaxeTaux`,2)  AS `P_TaxeTaux`,
SUM(ROUND(`P`.`Honoraire`,2))          AS `P_Honoraire`,
SUM(ROUND(`P`.`FraisDivers`,2))          AS `P_FraisDivers`,
`P`.`CommissionPourcent` AS `P_CommissionPourcent`,
SUM(`P`.`CommissionMontant`)  AS `P_CommissionMontant`,
`P`.`Notes`              AS `P_Notes`,
`P`.`Groupe`             AS `P_Groupe`,
`P`.`NoPolice`           AS `P_NoPolice`,
`P`.`SoldeTax`           AS `P_SoldeTax`,
`P`.`SoldeHon`           AS `P_SoldeHon`,
SUM(ROUND(`P`.`SoldePrime`,2))         AS `P_SoldePrime`,
SUM(`P`.`SoldeNonTax`)        AS `P_SoldeNonTax`,
SUM(ROUND((`P`.`PrimeTotal` + `P`.`Honoraire`),2)) AS `P_PrimeTotHonoraire`,
SUM(ROUND(((`P`.`PrimeTotal` + `P`.`Honoraire`) + `P`.`Taxe`),2)) AS `P_PrimeTotHonoraireTaxe`,
SUM(ROUND(((`P`.`PrimeTotal` + `P`.`Honoraire` + P.FraisDivers) + `P`.`Taxe`),2)) AS `P_PrimeTotHonoraireFDTaxe`,
SUM(ROUND((`P`.`PrimeTotal` - `P`.`NonTaxable`),2)) AS `P_Taxable`,
`SP`.`NomCourtFR`        AS `SP_NomCourtFR`,
`SP`.`NomCourtEN`        AS `SP_NomCourtEN`,
`SP`.`NomLongFR`         AS `SP_NomLongFR`,
`SP`.`NomLongEN`         AS `SP_NomLongEN`,
`SP`.`Code`              AS `SP_Code`,
`CL`.`Classe`            AS `CL_Classe`,
`CL`.`DescCourtFR`       AS `CL_DescCourtFR`,
`CL`.`DescCourtEN`       AS `CL_DescCourtEN`,
`CL`.`DescLongFR`        AS `CL_DescLongFR`,
`CL`.`DescLongEN`        AS `CL_DescLongEN`,
`CI`.`PKCieDetail`       AS `CI_PKCieDetail`,
`CI`.`NomCourtFR`        AS `CI_NomCourtFR`,
`CI`.`NomCourtEN`        AS `CI_NomCourtEN`,
`CI`.`NomMoyenFR`        AS `CI_NomMoyenFR`,
`CI`.`NomMoyenEN`        AS `CI_NomMoyenEN`,
`CI`.`NomLongFR`         AS `CI_NomLongFR`,
`CI`.`CodeAgent`         AS `CI_CodeAgent`,
CI.AdminTel 	      AS CI_AdminTel,
 CI.AdminSansFraisTel     AS CI_AdminSansFraisTel,
 CI.AdminFax 	      AS CI_AdminFax,
 CI.AdminEmail 	      AS CI_AdminEmail,
 CI.SousTel 	      AS CI_SousTel,
 CI.SousSansFraisTel      AS CI_SousSansFraisTel,
 CI.SousFax 	      AS CI_SousFax,
 CI.SousEmail 	      AS CI_SousEmail,
 CI.SinTel 		      AS CI_SinTel,
 CI.SinSansFraisTel       AS CI_SinSansFraisTel,
 CI.SinFax 		      AS CI_SinFax,
 CI.SinEmail 	      AS CI_SinEmail,
 CI.AddSecondTel 	      AS CI_AddSecondTel,
 CI.AddSecondSansFraisTel AS CI_AddSecondSansFraisTel,
 CI.AddSecondFax 	      AS CI_AddSecondFax,
 CI.AddSecondEmail 	      AS CI_AddSecondEmail,
TRIM(CONCAT(IFNULL(`CI`.`Rue`,''), ' ', IFNULL(`CI`.`App`,'')))       AS `CI_RueApp`,
TRIM(CONCAT(IFNULL(`CI`.`Ville`,''),' ',IFNULL(`CI`.`Province`,''), ' ', IFNULL(`CI`.`CPPostal`,'')))  AS `CI_VilleProvCP`,
 TRIM(CONCAT(IFNULL(`CI`.`RueSec`,''), ' ', IFNULL(`CI`.`AppSec`,'')))       AS `CI_RueAppSec`,
TRIM(CONCAT(IFNULL(`CI`.`VilleSec`,''),' ',IFNULL(`CI`.`ProvinceSec`,''), ' ', IFNULL(`CI`.`CPPostalSec`,'')))  AS `CI_VilleProvCPSec`,
`Cie`.`Fax`              AS `Cie_Fax`,
`Cie`.`Rue`              AS `Cie_Rue`,
`Cie`.`Ville`            AS `Cie_Ville`,
`G`.`DescCourtFR`        AS `G_DescCourtFR`,
`G`.`DescCourtEN`        AS `G_DescCourtEN`,
`G`.`DescLongFR`         AS `G_DescLongFR`,
`G`.`DescLongEN`         AS `G_DescLongEN`,
`M`.`TextFR`             AS `M_TextFR`,
`M`.`TextEN`             AS `M_TextEN`,
`M`.`CodeFR`             AS `M_CodeFR`,
`M`.`CodeEN`             AS `M_CodeEN`,
`C`.`PKClient`           AS `C_PKClient`,
`C`.`FKFicheClient`      AS `C_FKFicheClient`,
`C`.`FKRelIndividu`      AS `C_FKRelIndividu`,
`C`.`Nom`                AS `C_Nom`,
`C`.`Prenom`             AS `C_Prenom`,
CAST(CONCAT(`C`.`Prenom`,' ',`C`.`Nom`) AS CHAR CHARSET utf8) AS `C_NomComplet`,
GROUP_CONCAT(IF(PN.Main, IFNULL(PN.NumberFormated,PN.Number), NULL)) AS MainNumber,
(SELECT GROUP_CONCAT(IFNULL(PN2.NumberFormated,PN2.Number)) FROM PhoneNumber AS PN2 WHERE PN2.FKClient = C.PKClient AND PN2.Actif AND PN2.FKPhoneNumberType = 1 AND NOT PN2.Main) AS HomeNumber,
(SELECT GROUP_CONCAT(IFNULL(PN2.NumberFormated,PN2.Number)) FROM PhoneNumber AS PN2 WHERE PN2.FKClient = C.PKClient AND PN2.Actif AND PN2.FKPhoneNumberType = 2 AND NOT PN2.Main) AS FaxNumber,
(SELECT GROUP_CONCAT(IFNULL(PN2.NumberFormated,PN2.Number)) FROM PhoneNumber AS PN2 WHERE PN2.FKClient = C.PKClient AND PN2.Actif AND PN2.FKPhoneNumberType = 3 AND NOT PN2.Main) AS WorkNumber,
(SELECT GROUP_CONCAT(IFNULL(PN2.NumberFormated,PN2.Number)) FROM PhoneNumber AS PN2 WHERE PN2.FKClient = C.PKClient AND PN2.Actif AND PN2.FKPhoneNumberType = 4 AND NOT PN2.Main) AS MobileNumber,
(SELECT GROUP_CONCAT(IFNULL(PN2.NumberFormated,PN2.Number)) FROM PhoneNumber AS PN2 WHERE PN2.FKClient = C.PKClient AND PN2.Actif AND PN2.FKPhoneNumberType = 5 AND NOT PN2.Main) AS PagerNumber,
(SELECT GROUP_CONCAT(IFNULL(PN2.NumberFormated,PN2.Number)) FROM PhoneNumber AS PN2 WHERE PN2.FKClient = C.PKClient AND PN2.Actif AND PN2.FKPhoneNumberType = 6 AND NOT PN2.Main) AS InternationalNumber,
`C`.`Sexe`               AS `C_Sexe`,
`C`.`PermisConduire`     AS `C_PermisConduire`,
`C`.`DateNaissance`      AS `C_DateNaissance`,
`C`.`Occupation`         AS `C_Occupation`,
`C`.`Employeur`          AS `C_Employeur`,
`C`.`Adresse`            AS `C_Adresse`,
`C`.`Ville`              AS `C_Ville`,
`C`.`CodePostal`         AS `C_CodePostal`,
`C`.`Rue`                AS `C_Rue`,
`C`.`App`                AS `C_App`,
`C`.`Province`           AS `C_Province`,
GetEmailsFormated(`C`.`Courriel`) AS `C_Courriel`,
`C`.`PermisPerdu`        AS `C_PermisPerdu`,
`C`.`PermisPerduNote`    AS `C_PermisPerduNote`,
`C`.`Antecedents`        AS `C_Antecedents`,
`C`.`AntecedentsNote`    AS `C_AntecedentsNote`,
`C`.`Contrat`            AS `C_Contrat`,
`C`.`ContratNote`        AS `C_ContratNote`,
`C`.`Annule`             AS `C_Annule`,
`C`.`AnnuleNote`         AS `C_AnnuleNote`,
`C`.`Consentement`       AS `C_Consentement`,
`C`.`ConsentementNote`   AS `C_ConsentementNote`,
`C`.`AttDe`              AS `C_AttDe`,
`C`.`CodeStatut`         AS `C_CodeStatut`,
`C`.`PermisConduire`     AS `C_PermisConduire`,
`C`.`NomSalut`           AS `C_NomSalut`,
`Sa_Cli`.`DescFR`        AS `Sa_Cli_DescFR`,
`Sa_Cli`.`DescEN`        AS `Sa_Cli_DescEN`,
`FC`.`PKFicheClient`     AS `FC_PKFicheClient`,
`FC`.`FKLangue`          AS `FC_FKLangue`,
`FC`.`FKCabinet`         AS `FC_FKCabinet`,
`FC`.`FKSucc`            AS `FC_FKSucc`,
`FC`.`FKModule`          AS `FC_FKModule`,
`FC`.`FKEmploye`         AS `FC_FKEmploye`,
`FC`.`FKClient`          AS `FC_FKClient`,
`FC`.`FKAssure`          AS `FC_FKAssure`,
`FC`.`Reference`         AS `FC_Reference`,
`FC`.`Solicitation`      AS `FC_Solicitation`,
`FC`.`LienNoClient`      AS `FC_LienNoClient`,
`FC`.`Interet`           AS `FC_Interet`,
`FC`.`HonProf`           AS `FC_HonProf`,
`FC`.`TPA`               AS `FC_TPA`,
`S`.`ID`                 AS `S_ID`,
`S`.`NomCourtFR`         AS `S_NomCourtFR`,
`S`.`FKCabinet`          AS `S_FKCabinet`,
`S`.`NomCourtEN`         AS `S_NomCourtEN`,
`S`.`NomLongFR`          AS `S_NomLongFR`,
`S`.`NomLongEN`          AS `S_NomLongEN`,
IF(TRIM(CONCAT(IFNULL(S.Rue,''),' ',IFNULL(S.APP,''))) = '',S.Adresse1,TRIM(CONCAT(IFNULL(S.Rue,''),' ',IFNULL(S.APP,''))))                                      AS `S_Adresse1`,
IF(TRIM(CONCAT(IFNULL(S.Ville,''),' ',IFNULL(S.Province,''),' ',IFNULL(S.CodePostal,''))) = '',S.Adresse2,TRIM(CONCAT(IFNULL(S.Ville,''),' ',IFNULL(S.Province,''),' ',IFNULL(S.CodePostal,''))))   AS `S_Adresse2`,
`S`.`TauxInteret`        AS `S_TauxInteret`,
`S`.`MsgEnTeteFR`        AS `S_MsgEnTeteFR`,
`S`.`MsgEnTeteEN`        AS `S_MsgEnTeteEN`,
`S`.`TelBurreau`         AS `S_TelBurreau`,
`S`.`TelFax`             AS `S_TelFax`,
`S`.`TelSansFrais`       AS `S_TelSansFrais`,
`S`.`Courriel`           AS `S_Courriel`,
`S`.`Website`            AS `S_Website`,
`S`.`Code`               AS `S_Code`,
`S`.`CodeGL`             AS `S_CodeGL`,
`S`.`Proprietaire`       AS `S_Proprietaire`,
`DP`.`Code`              AS `DP_CodeProducteur`,
`DP`.`Nom`               AS `DP_Nom`,
IFNULL((SELECT ROUND((SUM(IFNULL(`Operation`.`MontantBrut`,0)) + SUM(ifNULL(`Operation`.`Honoraire`,0))) + SUM(IFNULL(`Operation`.`MontantTaxe`,0)) + SUM(IFNULL(`Operation`.`FDMontant`,0)),2) AS `Total`
		 FROM `Operation`
		 WHERE ((`Operation`.`Code` = 'R') AND (`Operation`.`FKClient` = `P`.`FKFicheClient`) AND (`Operation`.`NoIARD` = `P`.`NoPolice`))
		 GROUP BY `Operation`.`FKClient` , `Operation`.`NumOperation` , `Operation`.`DateOp`
		 ORDER BY `Operation`.`DateOp` DESC , `Operation`.`NumOperation` DESC
LIMIT 1),'') AS `P_MontantTotal`,
SUM(ROUND(`P`.`Solde` + `P`.`Taxe` + `P`.`Honoraire`, 2)) AS `P_MontantTotal1`,
CAST(NOW() AS TIME)      AS `Heure`,
DATE_FORMAT(NOW(),'%T') AS `HeureF`,
DATE_FORMAT(NOW(),'%r') AS `HeureA`,
`JourTexte`(NOW(),0)   AS `JourFR`,
`JourTexte`(NOW(),1)   AS `JourEN`,
UCASE(`JourTexte`(NOW(),0)) AS `JourMajFR`,
UCASE(`JourTexte`(NOW(),1)) AS `JourMajEN`,
LCASE(`JourTexte`(NOW(),0)) AS `JourMinFR`,
LCASE(`JourTexte`(NOW(),1)) AS `JourMinEN`,
CONCAT(DATE_FORMAT(NOW(),'%d'),' ',LCASE(`MoisTexte`(NOW(),0)),' ',DATE_FORMAT(NOW(), '%Y')) AS `DateMinF`,
CONCAT(LCASE(`MoisTexte`(NOW(),1)),' ',DATE_FORMAT(NOW(),'%d'),', ',DATE_FORMAT(NOW(), '%Y')) AS `DateMinA`,
CONCAT(DATE_FORMAT(NOW(),'%d'),' ',UCASE(`MoisTexte`(NOW(),0)),' ',DATE_FORMAT(NOW(), '%Y')) AS `DateMajF`,
CONCAT(UCASE(`MoisTexte`(NOW(),1)),' ',DATE_FORMAT(NOW(),'%d'),', ',DATE_FORMAT(NOW(), '%Y')) AS `DateMajA`,
`DateDlk`(NOW(),0)     AS `DateFR`,
`DateDlk`(NOW(),1)     AS `DateEN`,
CONCAT(DATE_FORMAT(NOW(),'%d'),' ',`MoisTexte`(NOW(),0),' ',DATE_FORMAT(NOW(), '%Y')) AS `DateF`,
CONCAT(`MoisTexte`(NOW(),1),' ',DATE_FORMAT(NOW(),'%d'),', ',DATE_FORMAT(NOW(), '%Y')) AS `DateA`"

    End Function


    ''' <summary>
    ''' Reads the field names registered for the 'Fusion-Sin#' table. Values are written to
    ''' FusionedData only when Empty is True: each name gets an empty string under a key adapted to
    ''' the run number. When Empty is False the table is read and then released, and nothing is
    ''' added.
    ''' </summary>
    Private Shared Sub GetSinistreChamp(FKFicheClient As Integer, FKPolice As Integer, Sequence As Integer, CodeLang As String, ByRef FusionedData As Dictionary(Of String, String), ByRef Champ As String, Optional Empty As Boolean = False, Optional run As Integer = 1)

        Dim paramWhere As String
        Dim rootNameSin As DataTable
        Dim NumAdd As String = ""

        ' When Champ is blank, paramWhere stays Nothing, which & treats as an empty string, so
        ' every field of the table is returned. Champ is pasted inside IN (...), so it must
        ' already be a comma-separated list of quoted SQL literals.
        If Champ.Trim <> "" Then
            ' A name can match either with its '#' removed or exactly as stored, so a caller may
            ' pass names in either form.
            paramWhere = String.Format("AND (REPLACE(ChampName,'#','') IN ({0}) OR ChampName IN ({0}))", Champ)
        End If
        rootNameSin = G_DBConnection.GetDataTable("SELECT * FROM EvrorenPublic.ColumnDisplayName WHERE TableName = 'Fusion-Sin#' " & paramWhere, False)

        ' The '#' placeholder becomes "" on the first run and a two-digit suffix on later runs.
        ' With run = 3, NumAdd is "03", so each '#' in a name is replaced by "03".
        If run > 1 Then
            NumAdd = run.ToString("00")
        End If
        If Empty Then
            For Each row As DataRow In rootNameSin.Rows
                ' The ContainsKey check comes first because Dictionary.Add throws on a duplicate
                ' key, and another step may already have produced the same placeholder.
                If Not FusionedData.ContainsKey(row("ChampName").ToString.Replace("#", NumAdd)) Then FusionedData.Add(row("ChampName").ToString.Replace("#", NumAdd), "")
            Next
        End If
        rootNameSin.Dispose()
    End Sub

    ''' <summary>
    ''' A do-nothing callback that matches G_FunctionStocker. The FusionDocx overloads pass it when
    ''' the caller has no progress display, and it ignores every progress message.
    ''' </summary>
    Private Shared Sub FunctVide(Args As Object)

    End Sub
    ''' <summary>
    ''' Forwards to the full overload with NoCond set to 0, keeping the vehicle, location, creditor
    ''' and checked-item inputs.
    ''' </summary>
    Shared Sub FusionRTF(ByRef RTFDoc As String, ByVal FKFicheClient As Integer, ByVal FKPolice As List(Of Integer), Sequence As Integer, CodeLang As String, ByRef user As cEmployee, TypeFusion As e_FusionType, ByVal Vehs As cEvrorenDataTable, ByVal Emplacement As cEvrorenDataTable, ByVal Creancier As cEvrorenDataSet, ByVal CheckedItems As CheckedListBox.CheckedItemCollection, CalledFunction As G_FunctionStocker, ByRef IsFODT As Boolean, ByRef Champ As String, IsVie As Boolean, FusionFiligramme As Boolean)
        FusionRTF(RTFDoc, FKFicheClient, FKPolice, Sequence, 0, CodeLang, user, TypeFusion, Vehs, Emplacement, Creancier, CheckedItems, CalledFunction, IsFODT, Champ, IsVie, FusionFiligramme)
    End Sub


    ''' <summary>
    ''' Forwards with Nothing for Vehs, Emplacement, Creancier and CheckedItems. The FusionDocx
    ''' overloads pass empty objects instead.
    ''' </summary>
    Shared Sub FusionRTF(ByRef RTFDoc As String, ByVal FKFicheClient As Integer, ByVal FKPolice As List(Of Integer), Sequence As Integer, NoCond As Integer, CodeLang As String,
                     ByRef user As cEmployee, TypeFusion As e_FusionType, CalledFunction As G_FunctionStocker, ByRef IsFODT As Boolean, ByRef Champ As String, IsVie As Boolean, FusionFiligramme As Boolean)
        FusionRTF(RTFDoc, FKFicheClient, FKPolice, Sequence, NoCond, CodeLang, user, TypeFusion, Nothing, Nothing, Nothing, Nothing, CalledFunction, IsFODT, Champ, IsVie, FusionFiligramme)
    End Sub

    ''' <summary>
    ''' Merges data into a template held in memory as a string. It builds a dictionary that maps
    ''' each placeholder to its value, then replaces every placeholder in RTFDoc. When IsFODT is
    ''' True it also merges images. Progress goes to CalledFunction in three forms: a single message
    ''' string, {Cpt, CptMax}, and a final {Cpt, CptMax, True}.
    ''' </summary>
    Private Shared Sub FusionRTF(ByRef RTFDoc As String, ByVal FKFicheClient As Integer, ByVal FKPolice As List(Of Integer), Sequence As Integer, NoCond As Integer, CodeLang As String,
                     ByRef user As cEmployee, TypeFusion As e_FusionType, ByVal Vehs As cEvrorenDataTable, ByVal Emplacement As cEvrorenDataTable, ByVal Creancier As cEvrorenDataSet, ByVal CheckedItems As CheckedListBox.CheckedItemCollection, CalledFunction As G_FunctionStocker, ByRef IsFODT As Boolean, ByRef Champ As String, IsVie As Boolean, FusionFiligramme As Boolean)

        Dim FusionedData As Dictionary(Of String, String)
        Dim Cpt As Integer
        Dim CptMax As Integer
        Dim KeyVal As KeyValuePair(Of String, String)
        Dim PKCabinet As Integer

        ' Application.DoEvents after each progress call lets the UI repaint while this long work
        ' runs on the calling thread.
        CalledFunction.Invoke(New ArrayList From {"Preparing Merge"})
        Application.DoEvents()
        FusionedData = GetChampFusion(FKFicheClient, FKPolice, Sequence, NoCond, CodeLang, TypeFusion, Vehs, Emplacement, Creancier, CheckedItems, user, Champ, IsVie)
        Cpt = 0
        CalledFunction.Invoke(New ArrayList From {"Lodaing Template file"})
        Application.DoEvents()
        ' These three calls add user, producer and module-responsible fields to the same
        ' dictionary, so they must not produce keys already added by GetChampFusion.
        GetUtilisateurFusionData(FusionedData, user)
        ' FKPolice(0) requires at least one policy in the list; an empty list throws
        ' ArgumentOutOfRangeException here.
        GetProducteurFusionData(FusionedData, FKFicheClient, FKPolice(0))
        GetModuleResponsableFusionData(FusionedData, FKFicheClient)
        ' The five date keys are added with Add, which throws ArgumentException if an earlier step
        ' already produced any of these names.
        FusionedData.Add("@DATEDUJOUR@", G_DBConnection.GetCurrentDateTime.ToString("yyyy/MM/dd"))
        FusionedData.Add("@DATEDUJOURFR@", G_DBConnection.GetDateFR)
        FusionedData.Add("@DATEDUJOUREN@", G_DBConnection.GetDateEN)
        ' The F and A forms are built by the database with MoisTexte, the same way as the DateF
        ' and DateA columns of GetChampDetailPol.
        FusionedData.Add("@DATEDUJOURF@", G_DBConnection.GetDataScalar("SELECT CONCAT(DATE_FORMAT(NOW(),'%d'),' ',`MoisTexte`(NOW(),0),' ',DATE_FORMAT(NOW(), '%Y'))").ToString)
        FusionedData.Add("@DATEDUJOURA@", G_DBConnection.GetDataScalar("SELECT CONCAT(`MoisTexte`(NOW(),1),' ',DATE_FORMAT(NOW(),'%d'),', ',DATE_FORMAT(NOW(), '%Y'))").ToString)

        ' CptMax is taken after every key has been added, so the progress total matches the
        ' replacement loop below.
        CptMax = FusionedData.Count
        ' Two extra steps are counted only in the FODT case, the only case in which FusionImages
        ' runs afterwards with the same Cpt and CptMax.
        If IsFODT Then CptMax += 2

        CalledFunction.Invoke(New ArrayList From {Cpt, CptMax})
        Application.DoEvents()

        ' Each key is replaced everywhere with an ordinal, case-sensitive String.Replace. The
        ' whole document is scanned once per key, so the cost grows with the number of keys times
        ' the template length.
        For Each KeyVal In FusionedData
            If IsFODT Then
                ' The value is escaped for the target format before insertion, so text with
                ' format-significant characters does not break the FODT or RTF markup.
                RTFDoc = RTFDoc.Replace(KeyVal.Key, StringExtension.FusionEscape(KeyVal.Value, "FODT"))
            Else
                RTFDoc = RTFDoc.Replace(KeyVal.Key, StringExtension.FusionEscape(KeyVal.Value, "RTF"))
            End If

            Cpt += 1
            CalledFunction.Invoke(New ArrayList From {Cpt, CptMax})
            Application.DoEvents()
        Next
        If IsFODT Then
            ' The value is read from the client file's FKSucc column and passed on as PKCabinet.
            PKCabinet = CInt(G_DBConnection.GetDataScalarNumeric($"select `FKSucc` from FicheClient where PKFicheClient= {FKFicheClient};", 0))
            RTFDoc = FusionImages(RTFDoc, user, PKCabinet, CalledFunction, Cpt, CptMax, FusionFiligramme)
        End If
        ' The third element True marks the merge as finished for the progress receiver.
        CalledFunction.Invoke(New ArrayList From {Cpt, CptMax, True})
        Application.DoEvents()

    End Sub

    ''' <summary>
    ''' Supplies an empty checked-item collection, taken from a new CheckedListBox, plus empty data
    ''' tables and an empty data set. The full overload therefore receives objects that are empty
    ''' but not Nothing.
    ''' </summary>
    Shared Sub FusionDocx(ByRef docStream As Stream, ByVal FKFicheClient As Integer, ByVal FKPolice As List(Of Integer), Sequence As Integer, CodeLang As String,
                         ByRef user As cEmployee, TypeFusion As e_FusionType, CalledFunction As G_FunctionStocker, ByRef Champ As String, IsVie As Boolean)
        Dim cIArr As CheckedListBox.CheckedItemCollection = New CheckedListBox().CheckedItems
        Dim dt As New cEvrorenDataTable
        Dim dtr As New cEvrorenDataTable
        Dim ds As New cEvrorenDataSet
        FusionDocx(docStream, FKFicheClient, FKPolice, Sequence, CodeLang, user, TypeFusion, dt, dtr, ds, cIArr, CalledFunction, Champ, IsVie)
    End Sub

    Shared Sub FusionDocx(ByRef docStream As Stream, ByVal FKFicheClient As Integer, ByVal FKPolice As List(Of Integer), Sequence As Integer, CodeLang As String,
                     ByRef user As cEmployee, TypeFusion As e_FusionType, ByVal Vehs As cEvrorenDataTable, ByVal Emplacement As cEvrorenDataTable, ByVal Creancier As cEvrorenDataSet,
                     ByVal CheckedItems As CheckedListBox.CheckedItemCollection, ByRef Champ As String, IsVie As Boolean)

        ' No progress receiver is given, so FunctVide is used and progress calls have no effect.
        Dim fnct As G_FunctionStocker = AddressOf FunctVide
        FusionDocx(docStream, FKFicheClient, FKPolice, Sequence, CodeLang, user, TypeFusion, Vehs, Emplacement, Creancier, CheckedItems, fnct, Champ, IsVie)
    End Sub

    Shared Sub FusionDocx(ByRef docStream As Stream, ByVal FKFicheClient As Integer, ByVal FKPolice As List(Of Integer), Sequence As Integer, CodeLang As String,
                          ByRef user As cEmployee, TypeFusion As e_FusionType, ByRef Champ As String, IsVie As Boolean)

        ' Combines both defaults: the no-op progress callback and empty selection inputs.
        Dim fnct As G_FunctionStocker = AddressOf FunctVide
        Dim cIArr As CheckedListBox.CheckedItemCollection = New CheckedListBox().CheckedItems
        Dim dt As New cEvrorenDataTable
        Dim dtr As New cEvrorenDataTable
        Dim ds As New cEvrorenDataSet
        FusionDocx(docStream, FKFicheClient, FKPolice, Sequence, CodeLang, user, TypeFusion, dt, dtr, ds, cIArr, fnct, Champ, IsVie)
    End Sub

    Shared Sub FusionDocx(ByRef docStream As Stream, ByVal FKFicheClient As Integer, ByVal FKPolice As List(Of Integer), Sequence As Integer, CodeLang As String,
                    ByRef user As cEmployee, TypeFusion As e_FusionType, ByVal Vehs As cEvrorenDataTable, ByVal Emplacement As cEvrorenDataTable, ByVal Creancier As cEvrorenDataSet,
                    ByVal CheckedItems As CheckedListBox.CheckedItemCollection, CalledFunction As G_FunctionStocker, ByRef Champ As String, IsVie As Boolean)

        ' Every FusionDocx overload ends here, and this one forwards with NoCond fixed at 0.
        FusionDocx(docStream, FKFicheClient, FKPolice, Sequence, 0, CodeLang, user, TypeFusion, Vehs, Emplacement, Creancier, CheckedItems, CalledFunction, Champ, IsVie)
    End Sub
End Class
