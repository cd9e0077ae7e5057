Partial Module Changement_1_19

    ''' <summary>
    ''' Calls six updaters and then ChangementRapport_1_19_20. Each updater whose body appears here
    ''' fills one Routine, joins PhoneNumber to get the client's numbers, and passes the Routine to
    ''' AddToDictio under its procedure name.
    ''' </summary>
    Private Sub ChangementSPForNewNumber()
        'Update
        UpdateSimpleSearch()
        UpdatePoliceAvecAssur()
        UpdateDetailsPolicesRapport()
        UpdateFicheClientDetail()
        UpdateInfoClientFC()
        UpdateDetailSin()

        ' Placed after every Update call, so it starts only once all six updaters have returned.
        ChangementRapport_1_19_20()

    End Sub

    ''' <summary>
    ''' Template for a new entry. It sets the same four fields that each updater here sets before
    ''' calling AddToDictio, with the name, parameter list and body left blank to be filled in.
    ''' </summary>
    Private Sub EmptyRoutine()
        Dim pRt As Routine
        '--< Template > --'
        pRt = New Routine
        pRt.ChangeTab = False
        pRt.RoutineType = e_RoutineType.StoredProc
        pRt.RoutineVariables = ""
        pRt.RoutineDefinition = ""

        AddToDictio("", pRt)
    End Sub

    ''' <summary>
    ''' Defines SP_V_DetailsSinistre. By default it returns one row per claim from Sinistres, joined
    ''' to its office, branch, policy, insurer, client, genre and the client's active phone numbers.
    ''' </summary>
    Private Sub UpdateDetailSin()
        Dim pRt As Routine
        '--< SP V_DetailsSinistre > --'
        pRt = New Routine
        pRt.ChangeTab = False
        pRt.RoutineType = e_RoutineType.StoredProc
        ' Arguments arrive as pWhere, pOrder, pChamps, pGroup but are spliced as SELECT, FROM,
        ' pWhere, pGroup, pOrder, so each must carry its own WHERE, GROUP BY or ORDER BY keyword.
        ' A blank pChamps selects the default columns. An empty pGroup becomes GROUP BY
        ' s.PKSinistre, which folds the rows repeated once per active phone number back to one per
        ' claim. Each GROUP_CONCAT lists the numbers of one type, formatted form first, and a Main
        ' number appears only under MainNumber.
        pRt.RoutineVariables = "(pWhere TEXT,pOrder TEXT,pChamps TEXT,pGroup TEXT)"
        ' When pol.FKClasse is 1, the vehicle columns (Vh, AL to B4L, QEFFA 'x') are filled and
        ' Emplacement, RespCiv, Batiment and Contenu are blank; otherwise the reverse. A claim
        ' with no matching policy makes FKClasse NULL, so both tests fail and all of those columns
        ' are blank. ClPol joins 'c', FKFicheClient, 'p' and NoPolice: 12 and A7 give 'c12pA7'.
        ' SinTel wraps the toll-free number in parentheses only when it is non-blank, and joins
        ' ContactAj and Ajusteur with ' / ' only when both are non-blank: 'X', 'Y', 'A', 'B' give
        ' 'X (Y) A / B'.
        pRt.RoutineDefinition = _
"BEGIN
DECLARE pRequete TEXT;
DECLARE pChampsDefault TEXT;
SET pChampsDefault = ""
  CAST(CONCAT( 'c',s.`FKFicheClient`,'p',s.`NoPolice`) AS CHAR) AS ClPol ,
  s.`Assure`,
  s.`ContactCie`,
  s.`ContactAj`,
  s.`CieRef`,
  s.`Circonstances`,
  s.`Details`,
  s.`PKSinistre`,
  DateDlk(s.`SDateEff`,0) AS SDateEffF,
  DateDlk(s.`SDateEff`,1) AS SDateEffA,
  s.`Montant`,
  s.`DRVNM`,
  IF(pol.`FKClasse` = 1,s.`Vh`,'') AS Vh,
  s.`TiersNom`,
  CAST(IF(pol.`FKClasse` = 1, IFNULL(s.`AL`,0),' ')  AS CHAR) AS AL,
  CAST(IF(pol.`FKClasse` = 1, IFNULL(s.`B1L`,0),' ') AS CHAR) AS B1L,
  CAST(IF(pol.`FKClasse` = 1, IFNULL(s.`B2L`,0),' ') AS CHAR) AS B2L,
  CAST(IF(pol.`FKClasse` = 1, IFNULL(s.`B3L`,0),' ') AS CHAR) AS B3L,
  CAST(IF(pol.`FKClasse` = 1, IFNULL(s.`B4L`,0),' ') AS CHAR) AS B4L,
  CAST(IF(pol.`FKClasse` = 1, 'x', ' ') AS CHAR)     AS QEFFA,
  IF(pol.`FKClasse` <> 1,TRIM(CONCAT(TRIM(IFNULL(s.HabiAdress,'')),', ',TRIM(IFNULL(s.HabiVille,'')),', ',TRIM(IFNULL(s.HabiProv,'')),', ',TRIM(IFNULL(s.HabiCodePostal,'')))),'') AS Emplacement,
  CAST(IF(pol.`FKClasse` <> 1, IFNULL(s.`RespCiv`,0),' ') AS CHAR) AS RespCiv,
  s.`Franchise`,
  cab.`NomLongFR` AS CourtNom,
  suc.`NomLongFR`,
  suc.`NomLongEN`,
  suc.`TelBurreau`,
  suc.`TelFax`,
  suc.`Website`,
  DateDlk (pol.`DateEffective`, 0) AS DateEffF,
  DateDlk (pol.`DateEffective`, 1) AS DateEffA,
  DateDlk (pol.`DateEcheance`, 0)  AS DateEchF,
  DateDlk (pol.`DateEcheance`, 1)  AS DateEchA,
  pol.`NoPolice`,
  cd.`CodeAgent`,
  cd.`NomLongFR` AS NomCie,
  cd.`AdminFax`,
  cd.`AdminEmail`,
  cd.`SinEmail`,
  cd.`SinFax`,
  cd.`SinSansFraisTel`,
  CONCAT(IFNULL(TRIM(cd.`SinTel`),''),IF(IFNULL(TRIM(cd.`SinSansFraisTel`),'')<>'',' (',''),IFNULL(TRIM(cd.`SinSansFraisTel`),''),IF(IFNULL(TRIM(cd.`SinSansFraisTel`),'')<>'',')',''),' ',IF(IFNULL(TRIM(s.`ContactAj`),'') <> '' AND IFNULL(TRIM(s.`Ajusteur`),'') <> '',CONCAT(TRIM(s.`ContactAj`), ' / ', TRIM(s.`Ajusteur`)), CONCAT(IFNULL(TRIM(s.`ContactAj`),''), IFNULL(TRIM(s.`Ajusteur`),'')))) AS SinTel,
  cli.`Rue`,
  cli.`Ville`,
  cli.`CodePostal`,
  GROUP_CONCAT(IF(PN.Main, IFNULL(PN.NumberFormated,PN.Number), NULL)) AS MainNumber,
  GROUP_CONCAT(IF(PN.FKPhoneNumberType = 1 AND NOT PN.Main, IFNULL(PN.NumberFormated,PN.Number),NULL)) AS HomeNumber,
  GROUP_CONCAT(IF(PN.FKPhoneNumberType = 2 AND NOT PN.Main, IFNULL(PN.NumberFormated,PN.Number),NULL)) AS FaxNumber,
  GROUP_CONCAT(IF(PN.FKPhoneNumberType = 3 AND NOT PN.Main, IFNULL(PN.NumberFormated,PN.Number),NULL)) AS WorkNumber,
  GROUP_CONCAT(IF(PN.FKPhoneNumberType = 4 AND NOT PN.Main, IFNULL(PN.NumberFormated,PN.Number),NULL)) AS MobileNumber,
  GROUP_CONCAT(IF(PN.FKPhoneNumberType = 5 AND NOT PN.Main, IFNULL(PN.NumberFormated,PN.Number),NULL)) AS PagerNumber,
  GROUP_CONCAT(IF(PN.FKPhoneNumberType = 6 AND NOT PN.Main, IFNULL(PN.NumberFormated,PN.Number),NULL)) AS InternationalNumber,
  `GetEmailsFormated`(cli.Courriel) AS eMailAssu,
  gr.`DescLongFR`,
  gr.`DescLongEN`,
  IF(TRIM(IFNULL(s.Creancier,'')) = '','...',s.Creancier) AS CreFA,
  s.`CondNoPermis` AS Permis,
  s.`CondOccupation` AS CondProfession,
  s.`CondEmployeur` AS EmplNom,
  s.`AutoAnnee` AS Annee,
  s.`AutoType` AS `Type`,
  s.`AutoNoSerie` AS Serie,
  s.`AutoModele` AS Marque,
  CAST(IF(pol.`FKClasse` <> 1, IFNULL(s.BATL,0),' ') AS CHAR) AS Batiment,
  CAST(IF(pol.`FKClasse` <> 1, IFNULL(s.CONL,0),' ') AS CHAR)  AS Contenu "";
SET pRequete = ""FROM
  Sinistres AS s 
  LEFT JOIN Cabinets AS cab 
    ON cab.`ID` = s.`FKCabinet` 
  LEFT JOIN `Succursales` AS suc 
    ON suc.ID = s.`FKSuccursales` 
  LEFT JOIN `Polices` AS pol 
    ON pol.`PoliceNum` = s.`NoPolice` 
    AND pol.`FKFicheClient` = s.`FKFicheClient` 
  LEFT JOIN `CieDetails` AS cd 
    ON cd.`PKCieDetail` = pol.`FKCie` 
  LEFT JOIN `Clients` AS cli 
    ON cli.`PKClient` = s.`NoClient` 
  LEFT JOIN `Genres` AS gr 
    ON gr.`PKGenre` = pol.`FKGenre`
  LEFT JOIN PhoneNumber AS PN
    ON PN.`FKClient` = cli.`PKClient`
    AND PN.`Actif`
  LEFT JOIN PhoneNumberType AS PNT
    ON PNT.`PKPhoneNumberType` = PN.`FKPhoneNumberType`"";
	
IF pGroup = """" THEN
	SET pGroup = ""GROUP BY s.PKSinistre"";
END IF;

IF TRIM(pChamps) = """" THEN SET @pRequete = CONCAT(""Select "",pChampsDefault,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);
    ELSE SET @pRequete = CONCAT(""Select "",pChamps,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);
      END IF;
      
      PREPARE stmt FROM @pRequete;
  EXECUTE stmt;
END"

        ' SP_V_DetailsPolicesRapport and SP_V_SimpleSearch share this pWhere, pOrder, pChamps,
        ' pGroup signature and the same splicing, so callers build arguments the same way for all
        ' three.
        AddToDictio("SP_V_DetailsSinistre", pRt)
    End Sub

    ''' <summary>
    ''' Defines SP_V_InfoClientFC, with one row per client. It joins salutation, status,
    ''' communication list, email, pending address change and phone data. The Antecedents,
    ''' Consentement and Contrat codes become FR and EN text through the YNNA group of
    ''' EvrorenPublic.CodeNonCSIO.
    ''' </summary>
    Private Sub UpdateInfoClientFC()
        Dim pRt As Routine
        '--< SP V_InfoClientFC > --'
        pRt = New Routine
        pRt.ChangeTab = False
        pRt.RoutineType = e_RoutineType.StoredProc
        ' pWhere is the only input. It lands between FROM and the fixed GROUP BY C.PKClient and
        ' ORDER BY FKRelIndividu, 'Prenom Nom', so it must be empty or start with WHERE. There is
        ' no pChamps, pGroup or pOrder here.
        pRt.RoutineVariables = "(pWhere TEXT)"
        ' ForeColor is '255,96,96,96' only when AttDe and ProprioActio are both blank once hyphens
        ' are removed, and '0' otherwise. Display shows ProprioActio when it is non-blank.
        ' Otherwise it shows AttDe, or '(Prenom Nom)' when AttDe is blank or only hyphens, then '
        ' Employeur: ' plus the employer when there is one. Example: ProprioActio '', AttDe '--',
        ' Prenom 'A', Nom 'B', Employeur 'C' gives '(A B) Employeur: C'. CCL_DescFR and CCL_DescEN
        ' use the personal texts for TypeClient 'Personnel' and the commercial texts otherwise.
        pRt.RoutineDefinition = _
"BEGIN
DECLARE pRequete TEXT;
DECLARE pChampsDefault TEXT;
DECLARE pOrderBy TEXT;
SET pChampsDefault = ""ST.`DescFR` AS St_Cli_DescFR,
						ST.`DescEN` AS St_Cli_DescEN, 
						C.FKRelIndividu AS Individu, 
						SL.`DescFR` AS Sa_Cli_DescFR, 
						SL.`DescEN` AS Sa_Cli_DescEN, 
						C.`ProprioActio` AS Cli_ProActio, 
						C.`AttDe` AS Cli_AttDe, 
						EM.`eMail` AS Cli_Courriel, 
						C.`PKClient` AS FC_FKClient, 
						C.`CodePostal` AS Cli_CodePostal, 
						C.`Ville` AS Cli_Ville,
						C.`Province` AS Cli_Province,
						C.`Rue` AS Cli_RueSansApp,
						C.`App` AS Cli_App,
						IF(CCA.PKClientChangementAdresseFuture is NULL,FALSE,TRUE) AS Cli_AddFut,
						IFNULL(IF(C.TypeClient = 'Personnel',CCL.DescFR, CCL.DescCommFR),'') AS `CCL_DescFR`,
						IFNULL(IF(C.TypeClient = 'Personnel',CCL.DescEN, CCL.DescCommEN),'') AS `CCL_DescEN`,
						IF(TRIM(REPLACE(IFNULL(C.AttDe,''),'-','')) = '' AND TRIM(REPLACE(IFNULL(C.`ProprioActio`,''),'-','')) = '', '255,96,96,96','0') AS ForeColor,
						IF(TRIM(IFNULL(C.`ProprioActio`,'')) = '',CONCAT(IF(TRIM(REPLACE(IFNULL(C.`AttDe`,''),'-','')) = '',CONCAT('(',TRIM(CONCAT(TRIM(IFNULL(`C`.`Prenom`,'')), ' ', TRIM(IFNULL(`C`.`Nom`,'')))),')'),C.AttDe),IF(TRIM(IFNULL(C.`Employeur`,'')) = '','',CONCAT(' Employeur: ', C.`Employeur`))),TRIM(IFNULL(C.`ProprioActio`,''))) AS Display,
						   (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescFR` AS `DescFR`
							FROM   `EvrorenPublic`.`CodeNonCSIO`
							WHERE  `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YNNA'
									 AND  `EvrorenPublic`.`CodeNonCSIO`.`Code` = `C`.`Antecedents`)                            AS `Antecedents_DescFR`,
						   (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescEN` AS `DescEN`
							FROM   `EvrorenPublic`.`CodeNonCSIO`
							WHERE  `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YNNA'
									 AND `EvrorenPublic`.`CodeNonCSIO`.`Code` = `C`.`Antecedents`)                            AS `Antecedents_DescEN`,
						(SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescFR` AS `DescFR`
								FROM   `EvrorenPublic`.`CodeNonCSIO`
								WHERE  `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YNNA'
										 AND `EvrorenPublic`.`CodeNonCSIO`.`Code` = `C`.`Consentement`) AS `Consentement_DescFR`,
						(SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescEN` AS `DescEN`
							FROM   `EvrorenPublic`.`CodeNonCSIO`
							WHERE   `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YNNA'
									 AND `EvrorenPublic`.`CodeNonCSIO`.`Code` = `C`.`Consentement`) AS `Consentement_DescEN`,
						   (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescFR` AS `DescFR`
							FROM   `EvrorenPublic`.`CodeNonCSIO`
							WHERE  `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YNNA'
									 AND  `EvrorenPublic`.`CodeNonCSIO`.`Code` = `C`.`Contrat`) AS `Contrat_DescFR`,
						   (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescEN` AS `DescEN`
							FROM   `EvrorenPublic`.`CodeNonCSIO`
							WHERE  `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YNNA'
									 AND `EvrorenPublic`.`CodeNonCSIO`.`Code` = `C`.`Contrat`) AS `Contrat_DescEN`,
						`C`.`Occupation` AS `Cli_Occupation`,
						`C`.`DateNaissance` AS `Cli_DateNaissance`,
						`datedlk`(`C`.`DateNaissance`, 0) AS `Cli_DateNaissanceFR`,
						`datedlk`(`C`.`DateNaissance`, 1) AS `Cli_DateNaissanceEN`,
						getage(`C`.`DateNaissance`) AS `Cli_Age`,
						GROUP_CONCAT(IF(PN.Main, IFNULL(PN.NumberFormated,PN.Number), NULL)) AS Cli_MainNumber,
						GROUP_CONCAT(IF(PN.FKPhoneNumberType = 1 AND NOT PN.Main, IFNULL(PN.NumberFormated,PN.Number),NULL)) AS Cli_HomeNumber,
						GROUP_CONCAT(IF(PN.FKPhoneNumberType = 2 AND NOT PN.Main, IFNULL(PN.NumberFormated,PN.Number),NULL)) AS Cli_FaxNumber,
						GROUP_CONCAT(IF(PN.FKPhoneNumberType = 3 AND NOT PN.Main, IFNULL(PN.NumberFormated,PN.Number),NULL)) AS Cli_WorkNumber,
						GROUP_CONCAT(IF(PN.FKPhoneNumberType = 4 AND NOT PN.Main, IFNULL(PN.NumberFormated,PN.Number),NULL)) AS Cli_MobileNumber,
						GROUP_CONCAT(IF(PN.FKPhoneNumberType = 5 AND NOT PN.Main, IFNULL(PN.NumberFormated,PN.Number),NULL)) AS Cli_PagerNumber,
						GROUP_CONCAT(IF(PN.FKPhoneNumberType = 6 AND NOT PN.Main, IFNULL(PN.NumberFormated,PN.Number),NULL)) AS Cli_InternationalNumber,
						`C`.`NomSalut` AS `Cli_NomSalut`,
						CONCAT(`C`.`Prenom`, ' ', `C`.`Nom`) AS `Cli_NomComplet`,
						`C`.`Remarque` AS `Cli_Remarque`"";
SET pRequete = ""FROM Clients AS C
		LEFT JOIN LstSalutation AS SL
		  ON SL.`Code` = C.`CodeSalut`
		LEFT JOIN LstStatut AS ST
		  ON ST.`Code` = C.`CodeStatut`
		LEFT JOIN ClientCommunicationList AS CCL
		  ON CCL.PKClientCommunicationList = C.FKClientCommunicationList
		LEFT JOIN eMail AS EM
		  ON EM.`PKeMail` = C.`Courriel`
		LEFT JOIN ClientChangementAdresseFuture AS CCA
		  ON CCA.FKClient = C.PKClient
		  AND CCA.Statut = 'ToChange'
		LEFT JOIN PhoneNumber AS PN
		  ON PN.`FKClient` = C.`PKClient`
		  AND PN.`Actif`
		LEFT JOIN PhoneNumberType AS PNT
		  ON PNT.`PKPhoneNumberType` = PN.`FKPhoneNumberType`"";
SET pOrderBy = ""ORDER BY C.`FKRelIndividu`, CONCAT(`C`.`Prenom`, ' ', `C`.`Nom`)"";
SET @pRequete = CONCAT(""SELECT "",pChampsDefault,"" "",pRequete,"" "",pWhere,"" GROUP BY C.PKClient "",pOrderBy);
PREPARE stmt FROM @pRequete;
EXECUTE stmt;
END"

        ' The registered body keeps one row per client only through its GROUP BY C.PKClient. The
        ' PhoneNumber join repeats a client once per active number, and each ToChange
        ' address-change row repeats it again. Cli_AddFut is true as soon as one such row exists.
        AddToDictio("SP_V_InfoClientFC", pRt)
    End Sub


End Module
