Partial Public Module Changement_1_13
    ''' <summary>
    ''' Runs one batch of database changes in a fixed order: it defines and registers two reporting
    ''' stored procedures, registers three rows in the Rapports table through addRapport, adds one
    ''' column each to FicheClient, Succursales and GLEmployer, and then stamps Licences. Being
    ''' Private, it can only be called from code in the Changement_1_13 module, whose partial parts
    ''' may sit in other source files. Nothing here catches exceptions, so a failure in any call
    ''' leaves the sub at once and skips every later step, including the final Licences update. This
    ''' code does not undo the steps that already ran.
    ''' </summary>
    Private Sub ChangementZenmelia_1_13_70()
        ' Describes the first procedure; its body is assigned on the next line. The four TEXT
        ' parameters are SQL fragments spliced into dynamic statements. pWhere lands between the
        ' joins and GROUP BY, so it must be empty or start with WHERE. pGroup is appended right
        ' after GROUP BY YEAR(O.DatePeriode), so it must be empty or start with a comma, as in
        ' ',G.PKGenre'. A blank pChamps selects the default column list. None of them may be NULL,
        ' because MySQL's CONCAT returns NULL when any argument is NULL, and PREPARE then gets no
        ' statement.
        Dim US_Create_ As New mEvroren.Routine With {.ChangeTab = False, .RoutineType = e_RoutineType.StoredProc, .RoutineVariables = "(pWhere TEXT,pOrder TEXT,pChamps TEXT,pGroup TEXT)"}
        ' Inside this VB literal each doubled quote becomes one double quote, which the SQL uses
        ' as its string delimiter; the closing """" compares the trimmed pChamps with an empty
        ' string. The body first builds a CREATE TEMPORARY TABLE ... SELECT over Operation and
        ' runs it with PREPARE and EXECUTE. It then copies the result into tempMoisAnnee2, because
        ' MySQL cannot open one temporary table twice in a single query and the final SELECT joins
        ' each year to the year before. Both tables are dropped first because they last for the
        ' session, and a second CREATE on the same connection would fail.
        US_Create_.RoutineDefinition = "BEGIN

DECLARE pRequete TEXT;
DECLARE pChampsDefault TEXT;
DECLARE PKGenre TEXT;
SET PKGenre = 'G.PKGenre,';
IF pGroup = '' THEN SET PKGenre = '1 AS PKGenre,'; END IF;
DROP TABLE IF EXISTS tempMoisAnnee;
SET @pTempTable = CONCAT(""CREATE TEMPORARY TABLE tempMoisAnnee
			SELECT
			G.DescCourtFR,
			G.DescCourtEN,
           "", PKGenre, ""
			YEAR(O.DatePeriode) AS Annee,YEAR(O.DatePeriode)+1 AS AnneePour,
			SUM(O.MontantBrut) AS TotalPrime, 
			SUM(O.MontantComiComp) AS TotalCommission,
			SUM(IF(O.Code IN ('N','R'),IF(O.SousCode = 'Y',-1,1),0)) AS AnneeContract,
			SUM(IF(O.Code = 'X', IF(O.SousCode = 'Y',-1,1),0)) AS AnneeAnnulContract,
			SUM(IF(MONTH(O.DatePeriode) = 1,O.MontantBrut,0)) AS JanvierPrime, 
			SUM(IF(MONTH(O.DatePeriode) = 1,O.MontantComiComp,0)) AS JanvierCommisison,
			SUM(IF(MONTH(O.DatePeriode) = 1 AND O.Code IN ('N','R'),IF(O.SousCode = 'Y',-1,1),0)) AS JanvierContract,
			SUM(IF(MONTH(O.DatePeriode) = 1 AND O.Code = 'X', IF(O.SousCode = 'Y',-1,1),0)) AS JanvierAnnulContract,
			SUM(IF(MONTH(O.DatePeriode) = 2,O.MontantBrut,0)) AS FevrierPrime,
			SUM(IF(MONTH(O.DatePeriode) = 2,O.MontantComiComp,0)) AS FevrierCommission,
			SUM(IF(MONTH(O.DatePeriode) = 2 AND O.Code IN ('N','R'),IF(O.SousCode = 'Y',-1,1),0)) AS FevrierContract,
			SUM(IF(MONTH(O.DatePeriode) = 2 AND O.Code = 'X', IF(O.SousCode = 'Y',-1,1),0)) AS FevrierAnnulContract,
			SUM(IF(MONTH(O.DatePeriode) = 3,O.MontantBrut,0)) AS MarsPrime,
			SUM(IF(MONTH(O.DatePeriode) = 3,O.MontantComiComp,0)) AS MarsCommission,
			SUM(IF(MONTH(O.DatePeriode) = 3 AND O.Code IN ('N','R'),IF(O.SousCode = 'Y',-1,1),0)) AS MarsContract,
			SUM(IF(MONTH(O.DatePeriode) = 3 AND O.Code = 'X', IF(O.SousCode = 'Y',-1,1),0)) AS MarsAnnulContract,
			SUM(IF(MONTH(O.DatePeriode) = 4,O.MontantBrut,0)) AS AvrilPrime,
			SUM(IF(MONTH(O.DatePeriode) = 4,O.MontantComiComp,0)) AS AvrilCommission,
			SUM(IF(MONTH(O.DatePeriode) = 4 AND O.Code IN ('N','R'),IF(O.SousCode = 'Y',-1,1),0)) AS AvrilContract,
			SUM(IF(MONTH(O.DatePeriode) = 4 AND O.Code = 'X', IF(O.SousCode = 'Y',-1,1),0)) AS AvrilAnnulContract,
			SUM(IF(MONTH(O.DatePeriode) = 5,O.MontantBrut,0)) AS MaiPrime,
			SUM(IF(MONTH(O.DatePeriode) = 5,O.MontantComiComp,0)) AS MaiCommission,
			SUM(IF(MONTH(O.DatePeriode) = 5 AND O.Code IN ('N','R'),IF(O.SousCode = 'Y',-1,1),0)) AS MaiContract,
			SUM(IF(MONTH(O.DatePeriode) = 5 AND O.Code = 'X', IF(O.SousCode = 'Y',-1,1),0)) AS MaiAnnulContract,
			SUM(IF(MONTH(O.DatePeriode) = 6,O.MontantBrut,0)) AS JuinPrime,
			SUM(IF(MONTH(O.DatePeriode) = 6,O.MontantComiComp,0)) AS JuinCommission,
			SUM(IF(MONTH(O.DatePeriode) = 6 AND O.Code IN ('N','R'),IF(O.SousCode = 'Y',-1,1),0)) AS JuinContract,
			SUM(IF(MONTH(O.DatePeriode) = 6 AND O.Code = 'X', IF(O.SousCode = 'Y',-1,1),0)) AS JuinAnnulContract,
			SUM(IF(MONTH(O.DatePeriode) = 7,O.MontantBrut,0)) AS JuilletPrime,
			SUM(IF(MONTH(O.DatePeriode) = 7,O.MontantComiComp,0)) AS JuilletCommission,
			SUM(IF(MONTH(O.DatePeriode) = 7 AND O.Code IN ('N','R'),IF(O.SousCode = 'Y',-1,1),0)) AS JuilletContract,
			SUM(IF(MONTH(O.DatePeriode) = 7 AND O.Code = 'X', IF(O.SousCode = 'Y',-1,1),0)) AS JuilletAnnulContract,
			SUM(IF(MONTH(O.DatePeriode) = 8,O.MontantBrut,0)) AS AoutPrime,
			SUM(IF(MONTH(O.DatePeriode) = 8,O.MontantComiComp,0)) AS AoutCommission,
			SUM(IF(MONTH(O.DatePeriode) = 8 AND O.Code IN ('N','R'),IF(O.SousCode = 'Y',-1,1),0)) AS AoutContract,
			SUM(IF(MONTH(O.DatePeriode) = 8 AND O.Code = 'X', IF(O.SousCode = 'Y',-1,1),0)) AS AoutAnnulContract,
			SUM(IF(MONTH(O.DatePeriode) = 9,O.MontantBrut,0)) AS SeptembrePrime,
			SUM(IF(MONTH(O.DatePeriode) = 9,O.MontantComiComp,0)) AS SeptembreCommission,
			SUM(IF(MONTH(O.DatePeriode) = 9 AND O.Code IN ('N','R'),IF(O.SousCode = 'Y',-1,1),0)) AS SeptembreContract,
			SUM(IF(MONTH(O.DatePeriode) = 9 AND O.Code = 'X', IF(O.SousCode = 'Y',-1,1),0)) AS SeptembreAnnulContract,
			SUM(IF(MONTH(O.DatePeriode) = 10,O.MontantBrut,0)) AS OctobrePrime,
			SUM(IF(MONTH(O.DatePeriode) = 10,O.MontantComiComp,0)) AS OctobreCommission,
			SUM(IF(MONTH(O.DatePeriode) = 10 AND O.Code IN ('N','R'),IF(O.SousCode = 'Y',-1,1),0)) AS OctobreContract,
			SUM(IF(MONTH(O.DatePeriode) = 10 AND O.Code = 'X', IF(O.SousCode = 'Y',-1,1),0)) AS OctobreAnnulContract,
			SUM(IF(MONTH(O.DatePeriode) = 11,O.MontantBrut,0)) AS NovembrePrime,
			SUM(IF(MONTH(O.DatePeriode) = 11,O.MontantComiComp,0)) AS NovembreCommission,
			SUM(IF(MONTH(O.DatePeriode) = 11 AND O.Code IN ('N','R'),IF(O.SousCode = 'Y',-1,1),0)) AS NovembreContract,
			SUM(IF(MONTH(O.DatePeriode) = 11 AND O.Code = 'X', IF(O.SousCode = 'Y',-1,1),0)) AS NovembreAnnulContract,
			SUM(IF(MONTH(O.DatePeriode) = 12,O.MontantBrut,0)) AS DecembrePrime,
			SUM(IF(MONTH(O.DatePeriode) = 12,O.MontantComiComp,0)) AS DecembreCommission,
			SUM(IF(MONTH(O.DatePeriode) = 12 AND O.Code IN ('N','R'),IF(O.SousCode = 'Y',-1,1),0)) AS DecembreContract,
			SUM(IF(MONTH(O.DatePeriode) = 12 AND O.Code = 'X', IF(O.SousCode = 'Y',-1,1),0)) AS DecembreAnnulContract
			FROM
			Operation AS O 
			LEFT JOIN LstCodeSousCodes AS LCSC 
			  ON LCSC.PKCodeSousCode = O.FKCodeSousCode 
			LEFT JOIN FicheClient AS FC 
			  ON FC.PKFicheClient = O.FKClient
			LEFT JOIN Genres AS G
			  ON G.PKGenre = O.FKGenre
			"", pWhere ,"" 
			GROUP BY YEAR(O.DatePeriode) "", pGroup,"";"");
	PREPARE stmt FROM @pTempTable;
	EXECUTE stmt;				
DROP TABLE IF EXISTS tempMoisAnnee2;
CREATE TEMPORARY TABLE tempMoisAnnee2 AS SELECT * FROM tempMoisAnnee;

SET pChampsDefault = ""N.Annee,
			N.DescCourtEN,
			N.DescCourtFR,
			N.TotalPrime, 
			N.TotalCommission,
			N.AnneeContract,
			N.AnneeAnnulContract,
			IFNULL(ROUND(N.TotalPrime/B.TotalPrime*100,2)-100,0) AS PourTotalPrime,
			IFNULL(ROUND(N.TotalCommission/B.TotalCommission*100,2)-100,0) AS PourTotalCommission,
			N.JanvierPrime, 
			N.JanvierCommisison,
			N.JanvierContract,
			N.JanvierAnnulContract,
			IFNULL(ROUND(N.JanvierPrime/B.JanvierPrime*100,2)-100,0) AS PourJanvierPrime,
			IFNULL(ROUND(N.JanvierCommisison/B.JanvierCommisison*100,2)-100,0) AS PourJanvierCommission,
			N.FevrierPrime,
			N.FevrierCommission,
			N.FevrierContract,
			N.FevrierAnnulContract,
			IFNULL(ROUND(N.FevrierPrime/B.FevrierPrime*100,2)-100,0) AS PourFevrierPrime,
			IFNULL(ROUND(N.FevrierCommission/B.FevrierCommission*100,2)-100,0) AS PourFevrierCommission,
			N.MarsPrime,
			N.MarsCommission,
			N.MarsContract,
			N.MarsAnnulContract,
			IFNULL(ROUND(N.MarsPrime/B.MarsPrime*100,2)-100,0) AS PourMarsPrime,
			IFNULL(ROUND(N.MarsCommission/B.MarsCommission*100,2)-100,0) AS PourMarsCommission,
			N.AvrilPrime,
			N.AvrilCommission,
			N.AvrilContract,
			N.AvrilAnnulContract,
			IFNULL(ROUND(N.AvrilPrime/B.AvrilPrime*100,2)-100,0) AS PourAvrilPrime,
			IFNULL(ROUND(N.AvrilCommission/B.AvrilCommission*100,2)-100,0) AS PourAvrilCommission,
			N.MaiPrime,
			N.MaiCommission,
			N.MaiContract,
			N.MaiAnnulContract,
			IFNULL(ROUND(N.MaiPrime/B.MaiPrime*100,2)-100,0) AS PourMaiPrime,
			IFNULL(ROUND(N.MaiCommission/B.MaiCommission*100,2)-100,0) AS PourMaiCommission,
			N.JuinPrime,
			N.JuinCommission,
			N.JuinContract,
			N.JuinAnnulContract,
			IFNULL(ROUND(N.JuinPrime/B.JuinPrime*100,2)-100,0) AS PourJuinPrime,
			IFNULL(ROUND(N.JuinCommission/B.JuinCommission*100,2)-100,0) AS PourJuinCommission,
			N.JuilletPrime,
			N.JuilletCommission,
			N.JuilletContract,
			N.JuilletAnnulContract,
			IFNULL(ROUND(N.JuilletPrime/B.JuilletPrime*100,2)-100,0) AS PourJuilletPrime,
			IFNULL(ROUND(N.JuilletCommission/B.JuilletCommission*100,2)-100,0) AS PourJuilletCommission,
			N.AoutPrime,
			N.AoutCommission,
			N.AoutContract,
			N.AoutAnnulContract,
			IFNULL(ROUND(N.AoutPrime/B.AoutPrime*100,2)-100,0) AS PourAoutPrime,
			IFNULL(ROUND(N.AoutCommission/B.AoutCommission*100,2)-100,0) AS PourAoutCommission,
			N.SeptembrePrime,
			N.SeptembreCommission,
			N.SeptembreContract,
			N.SeptembreAnnulContract,
			IFNULL(ROUND(N.SeptembrePrime/B.SeptembrePrime*100,2)-100,0) AS PourSeptembrePrime,
			IFNULL(ROUND(N.SeptembreCommission/B.SeptembreCommission*100,2)-100,0) AS PourSeptembreCommission,
			N.OctobrePrime,
			N.OctobreCommission,
			N.OctobreContract,
			N.OctobreAnnulContract,
			IFNULL(ROUND(N.OctobrePrime/B.OctobrePrime*100,2)-100,0) AS PourOctobrePrime,
			IFNULL(ROUND(N.OctobreCommission/B.OctobreCommission*100,2)-100,0) AS PourOctobreCommission,
			N.NovembrePrime,
			N.NovembreCommission,
			N.NovembreContract,
			N.NovembreAnnulContract,
			IFNULL(ROUND(N.NovembrePrime/B.NovembrePrime*100,2)-100,0) AS PourNovembrePrime,
			IFNULL(ROUND(N.NovembreCommission/B.NovembreCommission*100,2)-100,0) AS PourNovembreCommission,
			N.DecembrePrime,
			N.DecembreCommission,
			N.DecembreContract,
			N.DecembreAnnulContract,
			IFNULL(ROUND(N.DecembrePrime/B.DecembrePrime*100,2)-100,0) AS PourDecembrePrime,
			IFNULL(ROUND(N.DecembreCommission/B.DecembreCommission*100,2)-100,0) AS PourDecembreCommission "";

	SET pRequete = ""FROM tempMoisAnnee AS N
			LEFT JOIN tempMoisAnnee2 AS B 
			  ON N.Annee = B.AnneePour 
			  AND N.PKGenre = B.PKGenre
			ORDER BY N.Annee, N.DescCourtFR"";

	IF TRIM(pChamps) = """" THEN SET @pRequete = CONCAT(""Select "",pChampsDefault,"" "",pRequete);
	ELSE SET @pRequete = CONCAT(""Select "",pChamps,"" "",pRequete);
	END IF;

	PREPARE stmt FROM @pRequete;

	EXECUTE stmt;	
END"
        ' Registers the procedure as SP_V_RapportMoisAnnee. It returns one row per year, or per
        ' year and genre when grouped, joined to the row whose AnneePour equals that year; with an
        ' empty pGroup, PKGenre is the constant 1, so the join still pairs years. Contract columns
        ' count N and R operations, and the Annul columns count X operations, each +1, with
        ' SousCode Y turning it into -1: N, R and N/Y in March give MarsContract 1. Each Pour
        ' column is growth in percent: 1200 against 1000 gives 120.00 - 100 = 20. No prior-year
        ' row, or a zero prior total, gives NULL, which IFNULL turns into 0.
        AddToDictio("SP_V_RapportMoisAnnee", US_Create_)

        ' Registers the report row identified as MoisAnneeGenre. Its Tables value names
        ' SP_V_RapportMoisAnnee, which ties the report to the procedure above. Its GroupBy value
        ' ',G.PKGenre' carries the leading comma that the procedure's pGroup needs.
        ' ChampsVisibleDefault and ChampsTotalDispo list the same names, and each must match an
        ' alias in the procedure's default field list exactly as spelled there, so renaming an
        ' alias means changing both places. The field-name values use the aliases O, FC and G,
        ' which exist only inside the procedure's query, where Operation, FicheClient and Genres
        ' carry those aliases.
        mEvroren.G_DBConnection.addRapport("MoisAnneeGenre", "insert into `Rapports` (`FKCabinet`, `Ident`, `DescFR`, `DescEN`, `DescTxtFR`, `DescTxtEN`, `ChampsVisibleDefault`, `ChampsTotalDispo`, `SelectColumns`, `Tables`, `Where`, `GroupBy`, `Having`, `Order`, `FooterSum`, `FooterResumeFR`, `FooterResumeEN`, `Filtrer`, `UI`, `DateDefault`, `TypeRapport`, `ChampGLGestionName`, `ChampSuccName`, `ChampModuleName`, `ChampDateEffName`, `ChampDateEchName`, `ChampDateOpName`, `ChampDatePerName`, `ChampFKProdName`, `ChampFKUserName`, `ChampFKCategorieClient`, `ChampFKStatusPoliceName`, `ChampFKCIeName`, `ChampFKGenreName`, `ChampFKCodeSousCodeName`, `ChampChoixAgenceDirect`, `ChampFKLstCommissionPaye`, `ShowInRapportWindow`, `SpecialVisualize`, `ShowRowLine`, `TypeDeRapport`, `WhereFinDeMois`, `Comptabilite`, `ChartLstColName`, `ChartLstName`, `ChartDisplay`, `ChartLstNameEN`, `ChartDisplayEN`, `Actif`, `Updatedate`) " & vbCrLf &
            "values('0','MoisAnneeGenre','Mois année contrat','Month year contract','Mois année contrat','Month year contract'," &
            "'Annee,TotalPrime,TotalCommission,JanvierPrime,JanvierCommisison,FevrierPrime,FevrierCommission,MarsPrime,MarsCommission,AvrilPrime,AvrilCommission,MaiPrime,MaiCommission,JuinPrime,JuinCommission,JuilletPrime,JuilletCommission,AoutPrime,AoutCommission,SeptembrePrime,SeptembreCommission,OctobrePrime,OctobreCommission,NovembrePrime,NovembreCommission,DecembrePrime,DecembreCommission'," &
            "'Annee,TotalPrime,TotalCommission,JanvierPrime,JanvierCommisison,FevrierPrime,FevrierCommission,MarsPrime,MarsCommission,AvrilPrime,AvrilCommission,MaiPrime,MaiCommission,JuinPrime,JuinCommission,JuilletPrime,JuilletCommission,AoutPrime,AoutCommission,SeptembrePrime,SeptembreCommission,OctobrePrime,OctobreCommission,NovembrePrime,NovembreCommission,DecembrePrime,DecembreCommission'," &
            "'','SP_V_RapportMoisAnnee','LCSC.GroupFacture',',G.PKGenre',NULL,NULL,NULL,NULL,NULL,NULL,'Producteur,TypePol,Assureur,Module,Succursale',NULL,'Evroren',NULL,'O.FKSuccursale','FC.FKModule','O.DateEff',NULL,'O.DateOp',NULL,'O.PkProducteur',NULL,NULL,NULL,'O.FKCie','O.FKGenre',NULL,NULL,NULL,'1','Normal','0','Producteur',NULL,'0',NULL,NULL,NULL,NULL,NULL,'1','2017-05-04 15:53:59');")
        ' Adds the nullable one-character SansPapier column to FicheClient, placed after TPA.
        ' SP_V_FicheClientDetail, defined below, reads FC.SansPapier for its two SansPapier
        ' description columns. MySQL resolves column names in a procedure's statements when the
        ' procedure runs, not when it is created. So this column must exist by the time that
        ' procedure is first called, or its default query fails with an unknown-column error. The
        ' call passes the table and column names alongside the full ALTER statement, together with
        ' the same True and "DATABASE()" arguments as the other column additions in this sub.
        mEvroren.G_DBConnection.AddColumnToTable("FicheClient", "SansPapier", "ALTER TABLE `FicheClient` ADD COLUMN `SansPapier` VARCHAR(1) CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `TPA`;", True, "DATABASE()")

        ' Holds the second procedure's body, built in two appends: first the opening declarations
        ' with the default column list, then the FROM clause and the dynamic assembly. The pieces
        ' form valid SQL only when they are joined in this order, because the first append leaves
        ' a SQL string literal open that the second append's text must not reopen.
        Dim sqlString As String
        ' Opens the body, declares the two TEXT locals and starts the SQL assignment SET
        ' pChampsDefault = with a double quote that stays open. The next append supplies the whole
        ' column list and closes the string with "";. Because the list lives inside a
        ' double-quoted SQL string, every literal in those expressions must use single quotes, as
        ' the existing ones do; a stray double quote would end the string early and break the
        ' CREATE of the procedure.
        sqlString = "BEGIN
 DECLARE pRequete TEXT;
 DECLARE pChampsDefault TEXT;
 
 SET pChampsDefault ="""

        ' Default columns, each prefixed by its source alias. Cli_Conj_NomComplet adds ' & ' and
        ' the spouse only when a Con row exists, so first name F, last name L and no spouse give
        ' 'F L' once TRIM drops the trailing spaces. CLI_CodeBancaire pads the fiche key to five
        ' digits: 42 becomes '00042', or 'AB00042' with branch code AB. MySQL's LPAD cuts longer
        ' keys to five characters. Each CodeNonCSIO lookup is a scalar subquery, so a Groupe and
        ' Code pair matching two rows raises an error, and no match gives NULL.
        ' ASS_NomCompletSiDiff is empty when FKClient or FKAssure is NULL.
        sqlString &= "`FC`.`PKFicheClient`                                                                    AS `FC_PKFicheClient`,
       `FC`.`FKLangue`                                                                                         AS `FC_FKLangue`,
       `FC`.`FKCabinet`                                                                                        AS `FC_FKCabinet`,
       `FC`.`FKSucc`                                                                                           AS `FC_FKSucc`,
       `FC`.`FKModule`                                                                                         AS `FC_FKModule`,
       `FC`.`FKEmploye`                                                                                        AS `FC_FKEmploye`,
       `FC`.`FKClient`                                                                                         AS `FC_FKClient`,
       `FC`.`FKAssure`                                                                                         AS `FC_FKASsure`,
       `FC`.`Reference`                                                                                        AS `FC_Reference`,
       `FC`.`Solicitation`                                                                                     AS `FC_Solicitation`,
       `FC`.`LienNoClient`                                                                                     AS `FC_LienNoClient`,
       `FC`.`Interet`                                                                                          AS `FC_Interet`,
       `FC`.`HonProf`                                                                                          AS `FC_HonProf`,
       `FC`.`TPA`                                                                                              AS `FC_TPA`,
       `FC`.`FKEmployerOuvertPar`                                                                              AS `FC_FKEmployerOuvertPar`,
	   TRIM(CONCAT(TRIM(IFNULL(Con.Prenom,'')),' ',TRIM(IFNULL(Con.Nom,''))))                                   AS Nom_Conj,
	   TRIM(CONCAT(TRIM(IFNULL(C.Prenom,'')),' ',TRIM(IFNULL(C.Nom,'')),IF(Con.PKClient IS NULL,'',' & '),TRIM(IFNULL(Con.Prenom,'')),' ',TRIM(IFNULL(Con.Nom,'')))) AS Cli_Conj_NomComplet,
	   TRIM(CONCAT(TRIM(IFNULL(Sa_Cli.DescFR,'')),' ',TRIM(IFNULL(C.Prenom,'')),' ',TRIM(IFNULL(C.Nom,'')),IF(Con.PKClient IS NULL,'',' & '),TRIM(IFNULL(Sa_Con.DescFR,'')),' ',TRIM(IFNULL(Con.Prenom,'')),' ',TRIM(IFNULL(Con.Nom,'')))) AS Conj_Cli_Sa_NomCompletFR,
	   TRIM(CONCAT(TRIM(IFNULL(Sa_Cli.DescEN,'')),' ',TRIM(IFNULL(C.Prenom,'')),' ',TRIM(IFNULL(C.Nom,'')),IF(Con.PKClient IS NULL,'',' & '),TRIM(IFNULL(Sa_Con.DescEN,'')),' ',TRIM(IFNULL(Con.Prenom,'')),' ',TRIM(IFNULL(Con.Nom,'')))) AS Conj_Cli_Sa_NomCompletEN,
	   CONCAT(`S`.`Code`,LPAD(FC.PKFicheClient,5,'0')) 															AS CLI_CodeBancaireSuc,
	   LPAD(FC.PKFicheClient,5,'0') 																				AS CLI_CodeBancaire,
       IF(`FC`.`FKEmployerOuvertPar` < 0,CONCAT(`Owner`.`Prenom`, ' ', `Owner`.`Nom`, '(VELVOVOLite)'),CONCAT(`Owner`.`Prenom`, ' ', `Owner`.`Nom`)) AS `Owner_Name`,
       (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescFR` AS `DescFR`
        FROM   `EvrorenPublic`.`CodeNonCSIO`
        WHERE  ( ( `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YN' )
                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `FC`.`Interet` ) ))                               AS `Interet_DescFR`,
       (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescEN` AS `DescEN`
        FROM   `EvrorenPublic`.`CodeNonCSIO`
        WHERE  ( ( `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YN' )
                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `FC`.`Interet` ) ))                               AS `Interet_DescEN`,
       (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescFR` AS `DescFR`
        FROM   `EvrorenPublic`.`CodeNonCSIO`
        WHERE  ( ( `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YN' )
                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `FC`.`HonProf` ) ))                               AS `HonProf_DescFR`,
       (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescEN` AS `DescEN`
        FROM   `EvrorenPublic`.`CodeNonCSIO`
        WHERE  ( ( `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YN' )
                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `FC`.`HonProf` ) ))                               AS `HonProf_DescEN`,
       (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescFR` AS `DescFR`
        FROM   `EvrorenPublic`.`CodeNonCSIO`
        WHERE  ( ( `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YN' )
                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `FC`.`TPA` ) ))                                   AS `TPA_DescFR`,
       (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescEN` AS `DescEN`
        FROM   `EvrorenPublic`.`CodeNonCSIO`
        WHERE  ( ( `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YN' )
                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `FC`.`SansPapier` ) ))                            AS `SansPapier_DescEN`,
              (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescFR` AS `DescFR`
        FROM   `EvrorenPublic`.`CodeNonCSIO`
        WHERE  ( ( `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YN' )
                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `FC`.`SansPapier` ) ))                            AS `SansPapier_DescFR`,
       (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescEN` AS `DescEN`
        FROM   `EvrorenPublic`.`CodeNonCSIO`
        WHERE  ( ( `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YN' )
                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `FC`.`TPA` ) ))                                   AS `TPA_DescEN`,
       `C`.`PKClient`                                                                                          AS `Cli_PKClient`,
       `C`.`FKFicheClient`                                                                                     AS `Cli_FKFicheClient`,
       `C`.`FKRelIndividu`                                                                                     AS `Cli_FKRelIndividu`,
       `C`.`TypeClient`                                                                                        AS `Cli_TypeClient`,
       `C`.`CodeSalut`                                                                                         AS `Cli_CodeSalut`,
       `C`.`CodeStatut`                                                                                        AS `Cli_CodeStatut`,
       `C`.`Nom`                                                                                               AS `Cli_Nom`,
       `C`.`Prenom`                                                                                            AS `Cli_Prenom`,
       CAST(CONCAT(`C`.`Prenom`, ' ', `C`.`Nom`) AS CHAR)                                                      AS `Cli_NomComplet`,
       `C`.`TelCell`                                                                                           AS `Cli_TelCell`,
       `C`.`TelTrav`                                                                                           AS `Cli_TelTrav`,
       `C`.`Telephone`                                                                                         AS `Cli_Telephone`,
       `C`.`Sexe`                                                                                              AS `Cli_Sexe`,
       `C`.`PermisConduire`                                                                                    AS `Cli_PermisConduire`,
       `C`.`DateNaissance`                                                                                     AS `Cli_DateNaissance`,
       CONCAT(DATE_FORMAT(C.DateNaissance,'%d'),' ',`MoisTexte`(C.DateNaissance,0),' ',DATE_FORMAT(C.DateNaissance, '%Y')) AS `Cli_DateNaissanceF`,
       CONCAT(`MoisTexte`(C.DateNaissance,1),' ',DATE_FORMAT(C.DateNaissance,'%d'),', ',DATE_FORMAT(C.DateNaissance, '%Y')) AS `Cli_DateNaissanceA`,
       LOWER(CONCAT(DATE_FORMAT(C.DateNaissance,'%d'),' ',`MoisTexte`(C.DateNaissance,0),' ',DATE_FORMAT(C.DateNaissance, '%Y'))) AS `Cli_DateNaissanceMinF`,
       LOWER(CONCAT(`MoisTexte`(C.DateNaissance,1),' ',DATE_FORMAT(C.DateNaissance,'%d'),', ',DATE_FORMAT(C.DateNaissance, '%Y'))) AS `Cli_DateNaissanceMinA`,
       `getage`(`C`.`DateNaissance`)                                                                           AS `Cli_Age`,
       `datedlk`(`C`.`DateNaissance`, 0)                                                                       AS `Cli_DateNaissanceFR`,
       `datedlk`(`C`.`DateNaissance`, 1)                                                                       AS `Cli_DateNaissanceEN`,
       LOWER(`datedlk`(`C`.`DateNaissance`, 0))                                                                AS `Cli_DateNaissanceMinFR`,
       LOWER(`datedlk`(`C`.`DateNaissance`, 1))                                                                AS `Cli_DateNaissanceMinEN`,
       `C`.`Occupation`                                                                                        AS `Cli_Occupation`,
       `C`.`Employeur`                                                                                         AS `Cli_Employeur`,
       `C`.`Adresse`                                                                                           AS `Cli_Adresse`,
       TRIM(CONCAT(TRIM(IFNULL(`C`.`Rue`,'') ),' ',TRIM(IFNULL(`C`.`App`,''))))                                              
       AS `Cli_Rue`,
       `C`.`App`                                                                                               AS `Cli_App`,
       `C`.`Rue`                                                                                               AS `Cli_RueSansApp`,
       `C`.`Ville`                                                                                             AS `Cli_Ville`,
       `C`.`CodePostal`                                                                                        AS `Cli_CodePostal`,
       `C`.`Province`                                                                                          AS `Cli_Province`,
       `C`.`Pays`                                                                                              AS `Cli_Pays`,
       TRIM(CONCAT(TRIM(IFNULL(`C`.`Ville`,'')),' ',TRIM(IFNULL(`C`.`Province`,''))))                          AS `Cli_VilleProv`,
       `C`.`Courriel`                                                                                          AS `Cli_Courriel`,
       GetEmailsFormated(`C`.`Courriel`)                                                                       AS `Cli_Courriel_Fusion`,
       `C`.`Antecedents`                                                                                       AS `Cli_Antecedents`,
       `C`.`NomSalut`                                                                                          AS `Cli_NomSalut`,
       (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescFR` AS `DescFR`
        FROM   `EvrorenPublic`.`CodeNonCSIO`
        WHERE  ( ( `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YNNA' )
                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `C`.`Antecedents` ) ))                            AS `Antecedents_DescFR`,
       (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescEN` AS `DescEN`
        FROM   `EvrorenPublic`.`CodeNonCSIO`
        WHERE  ( ( `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YNNA' )
                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `C`.`Antecedents` ) ))                            AS `Antecedents_DescEN`,
       `C`.`AntecedentsNote`                                                                                   AS `Cli_AntecedentsNote`,
       `C`.`Contrat`                                                                                           AS `Cli_Contrat`,
       (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescFR` AS `DescFR`
        FROM   `EvrorenPublic`.`CodeNonCSIO`
        WHERE  ( ( `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YNNA' )
                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `C`.`Contrat` ) ))                                AS `Contrat_DescFR`,
       (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescEN` AS `DescEN`
        FROM   `EvrorenPublic`.`CodeNonCSIO`
        WHERE  ( ( `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YNNA' )
                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `C`.`Contrat` ) ))                                AS `Contrat_DescEN`,
       `C`.`ContratNote`                                                                                       AS `Cli_ContratNote`,
       `C`.`Annule`                                                                                            AS `Cli_Annule`,
       (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescFR` AS `DescFR`
        FROM   `EvrorenPublic`.`CodeNonCSIO`
        WHERE  ( ( `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YNNA' )
                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `C`.`Annule` ) ))                                 AS `Annule_DescFR`,
       (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescEN` AS `DescEN`
        FROM   `EvrorenPublic`.`CodeNonCSIO`
        WHERE  ( ( `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YNNA' )
                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `C`.`Annule` ) ))                                 AS `Annule_DescEN`,
       `C`.`AnnuleNote`                                                                                        AS `Cli_AnnuleNote`,
       `C`.`Consentement`                                                                                      AS `Cli_Consentement`,
       (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescFR` AS `DescFR`
        FROM   `EvrorenPublic`.`CodeNonCSIO`
        WHERE  ( ( `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YNNA' )
                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `C`.`Consentement` ) ))                           AS `Consentement_DescFR`,
       (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescEN` AS `DescEN`
        FROM   `EvrorenPublic`.`CodeNonCSIO`
        WHERE  ( ( `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YNNA' )
                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `C`.`Consentement` ) ))                           AS `Consentement_DescEN`,
       `C`.`ConsentementNote`                                                                                  AS `Cli_ConsentementNote`,
       `C`.`AttDe`                                                                                             AS `Cli_AttDe`,
       `C`.`ProprioActio`                                                                                      AS `Cli_ProActio`,
       `C`.`Remarque`                                                                                          AS `Cli_Remarque`,
       `A`.`PKClient`                                                                                          AS `ASS_PKClient`,
       `A`.`FKFicheClient`                                                                                     AS `ASS_FKFicheClient`,
       `A`.`FKRelIndividu`                                                                                     AS `ASS_FKRelIndividu`,
       `A`.`CodeSalut`                                                                                         AS `ASS_CodeSalut`,
       `A`.`CodeStatut`                                                                                        AS `ASS_CodeStatut`,
       `A`.`Nom`                                                                                               AS `ASS_Nom`,       
       `A`.`Prenom`                                                                                            AS `ASS_Prenom`,
       `A`.`TelCell`                                                                                           AS `ASS_TelCell`,
       `A`.`TelTrav`                                                                                           AS `ASS_TelTrav`,
       `A`.`Telephone`                                                                                         AS `ASS_Telephone`,
       `A`.`Sexe`                                                                                              AS `ASS_Sexe`,
       `A`.`PermisConduire`                                                                                    AS `ASS_PermisConduire`,
       `A`.`DateNaissance`                                                                                     AS `ASS_DateNaissance`,
       `A`.`Occupation`                                                                                        AS `ASS_Occupation`,
       `A`.`Employeur`                                                                                         AS `ASS_Employeur`,
       `A`.`Adresse`                                                                                           AS `ASS_Adresse`,
       `A`.`Rue`                                                                                               AS `ASS_Rue`,
       `A`.`App`                                                                                               AS `ASS_App`,
       `A`.`Ville`                                                                                             AS `ASS_Ville`,
       `A`.`CodePostal`                                                                                        AS `ASS_CodePostal`,
       `A`.`Province`                                                                                          AS `ASS_Province`,
       `A`.`Pays`                                                                                              AS `ASS_Pays`,
       `A`.`Courriel`                                                                                          AS `ASS_Courriel`,
       GetEmailsFormated(`A`.`Courriel`)                                                                       AS `ASS_Courriel_Fusion`,
       `A`.`Antecedents`                                                                                       AS `ASS_Antecedents`,
       `A`.`AntecedentsNote`                                                                                   AS `ASS_AntecedentsNote`,
       `A`.`Contrat`                                                                                           AS `ASS_Contrat`,
       `A`.`ContratNote`                                                                                       AS `ASS_ContratNote`,
       `A`.`Annule`                                                                                            AS `ASS_Annule`,
       `A`.`AnnuleNote`                                                                                        AS `ASS_AnnuleNote`,
       `A`.`Consentement`                                                                                      AS `ASS_Consentement`,
       `A`.`ConsentementNote`                                                                                  AS `ASS_ConsentementNote`,
       `A`.`AttDe`                                                                                             AS `ASS_AttDe`,
       CAST(CONCAT(`A`.`Prenom`, ' ', `A`.`Nom`) AS CHAR)                                                      AS `ASS_NomComplet`,
       IF(FC.FKClient <> FC.FKAssure,CAST(CONCAT(`A`.`Prenom`, ' ', `A`.`Nom`) AS CHAR),'')                    AS `ASS_NomCompletSiDiff`,
       `E`.`PKEmployer`                                                                                        AS `E_PKEmployer`,
       `E`.`Prenom`                                                                                            AS `E_Prenom`,
       `E`.`Nom`                                                                                               AS `E_Nom`,
       CAST(CONCAT(`E`.`Prenom`, ' ', `E`.`Nom`) AS CHAR)                                                      AS `E_NomComplet`,
       `E`.`Image`                                                                                             AS `E_Image`,
       `E`.`Langue`                                                                                            AS `E_Langue`,
       `E`.`FKCabinet`                                                                                         AS `E_FKCabinet`,
       `E`.`CurrentlyLoggedIn`                                                                                 AS `E_CurrentlyLoggedIn`,
       `E`.`Email`                                                                                             AS `E_Email`,
       `E`.`EmailFusion`                                                                                       AS `E_Email_Fusion`,
       `M`.`PkModule`                                                                                          AS `M_PkModule`,
       `M`.`FkCabinet`                                                                                         AS `M_FkCabinet`,
       `M`.`FkSuccursale`                                                                                      AS `M_FkSuccursale`,
       `M`.`CodeModule`                                                                                        AS `M_CodeModule`,
       `M`.`ModuleStart`                                                                                       AS `M_ModuleStart`,
       `M`.`ModuleEnd`                                                                                         AS `M_ModuleEnd`,
       `M`.`CustomOrder`                                                                                       AS `M_CustomOrder`,
       `S`.`ID`                                                                                                AS `Suc_ID`,
       `S`.`NomCourtFR`                                                                                        AS `Suc_NomCourtFR`,
       `S`.`FKCabinet`                                                                                         AS `Suc_FKCabinet`,
       `S`.`NomCourtEN`                                                                                        AS `Suc_NomCourtEN`,
       `S`.`NomLongFR`                                                                                         AS `Suc_NomLongFR`,
       `S`.`NomLongEN`                                                                                         AS `Suc_NomLongEN`,
       IF(TRIM(CONCAT(IFNULL(S.Rue,''),' ',IFNULL(S.APP,''))) = '',S.Adresse1,TRIM(CONCAT(IFNULL(S.Rue,''),' ',IFNULL(S.APP,''))))  AS `Suc_Adresse1`,  
       IF(TRIM(CONCAT(IFNULL(S.Ville,''),' ',IFNULL(S.Province,''),' ',IFNULL(S.CodePostal,''))) = '',S.Adresse2,TRIM(CONCAT(IFNULL(S.Ville,''),' ',IFNULL(S.Province,''),' ',IFNULL(S.CodePostal,''))))  AS `Suc_Adresse2`,  
       `S`.`MsgEnTeteFR`                                                                                       AS `Suc_MsgEnTeteFR`,
       `S`.`MsgEnTeteEN`                                                                                       AS `Suc_MsgEnTeteEN`,
       `S`.`TelBurreau`                                                                                        AS `Suc_TelBurreau`,
       `S`.`TelFax`                                                                                            AS `Suc_TelFax`,
       `S`.`TelSansFrais`                                                                                      AS `Suc_TelSansFrais`,
       `S`.`Courriel`                                                                                          AS `Suc_Courriel`,
       `S`.`Website`                                                                                           AS `Suc_Website`,
       `S`.`Code`                                                                                              AS `Suc_Code`,
       `S`.`CodeGL`                                                                                            AS `Suc_CodeGL`,
       `S`.`Proprietaire`                                                                                      AS `Suc_Proprietaire`,
       `Cab`.`ID`                                                                                              AS `Cab_ID`,
       `Cab`.`NomCourtFR`                                                                                      AS `Cab_NomCourtFR`,
       `Cab`.`NomCourtEN`                                                                                      AS `Cab_NomCourtEN`,
       `Cab`.`NomLongFR`                                                                                       AS `Cab_NomLongFR`,
       `Cab`.`NomLongEN`                                                                                       AS `Cab_NomLongEN`,
       `Cab`.`Adresse1`                                                                                        AS `Cab_Adresse1`,
       `Cab`.`Adresse2`                                                                                        AS `Cab_Adresse2`,
       `Cab`.`MsgEnTeteFR`                                                                                     AS `Cab_MsgEnTeteFR`,
       `Cab`.`MsgEnTeteEN`                                                                                     AS `Cab_MsgEnTeteEN`,
       `Cab`.`TelBurreau`                                                                                      AS `Cab_TelBurreau`,
       `Cab`.`TelFax`                                                                                          AS `Cab_TelFax`,
       `Cab`.`TelSansFrais`                                                                                    AS `Cab_TelSansFrais`,
       `Cab`.`Courriel`                                                                                        AS `Cab_Courriel`,
       `Cab`.`Website`                                                                                         AS `Cab_ColumnDisplayNameWebsite`,
       `P_Cli`.`PKProfession`                                                                                  AS `P_Cli_PKProfession`,
       `P_Cli`.`DescFR`                                                                                        AS `P_Cli_DescFR`,
       `P_Cli`.`DescEN`                                                                                        AS `P_Cli_DescEN`,
       `Sa_Cli`.`DescFR`                                                                                       AS `Sa_Cli_DescFR`,
       `Sa_Cli`.`DescEN`                                                                                       AS `Sa_Cli_DescEN`,
       `St_Cli`.`DescFR`                                                                                       AS `St_Cli_DescFR`,
       `St_Cli`.`DescEN`                                                                                       AS `St_Cli_DescEN`,
       `Cat`.`PKCategorie`                                                                                     AS `Cat_PKCategorie`,
       `Cat`.`FKCabinet`                                                                                       AS `Cat_FKCabinet`,
       `Cat`.`Code`                                                                                            AS `Cat_Code`,
       `Cat`.`DescFR`                                                                                          AS `Cat_DescFR`,
       `Cat`.`DescEN`                                                                                          AS `Cat_DescEN`,
       `Cat`.`System`                                                                                          AS `Cat_System`,
       `Cat`.`CustomOrder`                                                                                     AS `Cat_CustomOrder`,
       `Cat`.`BackgroundColor`                                                                                 AS `Cat_BackgroundColor`,
       `Cat`.`Active`                                                                                          AS `Cat_Active`,
       `Cat`.`Avertissement`                                                                                   AS `Cat_Avertissement`,
       `Profil`.`PKProfil`                                                                                     AS `Profil_PKProfil`,
       `Profil`.`FKCabinet`                                                                                    AS `Profil_FKCabinet`,
       `Profil`.`Code`                                                                                         AS `Profil_Code`,
       `Profil`.`DescFR`                                                                                       AS `Profil_DescFR`,
       `Profil`.`DescEN`                                                                                       AS `Profil_DescEN`,
       `Profil`.`System`                                                                                       AS `Profil_System`,
       `Profil`.`CustomOrder`                                                                                  AS `Profil_CustomOrder`,
       `Profil`.`BackgroundColor`                                                                              AS `Profil_BackgroundColor`,
       `Profil`.`Active`                                                                                       AS `Profil_Active`,
       `Langue`.`Code`                                                                                         AS `Langue_Code`,
       IFNULL(Sol.DescFR,FC.Solicitation)                                                                      AS Sol_DescFR,
       IFNULL(Sol.DescEN,FC.Solicitation)                                                                      AS Sol_DescEN,
       (SELECT COUNT(0) AS `COUNT(*)`
        FROM   `FilesSansPapier` `FSP`
        WHERE  ( ( `FSP`.`FKCabinet` = `FC`.`FKCabinet` )
                 AND ( `FSP`.`FKSuccursale` = `FC`.`FKSucc` )
                 AND ( `FSP`.`FKFicheClient` = `FC`.`PKFicheClient` )
                 AND ( `FSP`.`Assigned` = 'FKFicheClient' ) ))                                                 AS `NbImages`,
       IF(( (SELECT COUNT(0) AS `COUNT(*)`
             FROM   `FilesSansPapier` `FSP`
             WHERE  ( ( `FSP`.`FKCabinet` = `FC`.`FKCabinet` )
                      AND ( `FSP`.`FKSuccursale` = `FC`.`FKSucc` )
                      AND ( `FSP`.`FKFicheClient` = `FC`.`PKFicheClient` )
                      AND ( `FSP`.`Assigned` = 'FKFicheClient' ) )) > 0 ), '255,255,255,0', '255,255,255,255') AS `ImageBackColor`,
       (SELECT GROUP_CONCAT(CONCAT(`Rel`.`Prenom`, ' ', `Rel`.`Nom`) SEPARATOR ', ') AS `Cli_Conjoint`
        FROM   `Clients` `Rel`
        WHERE  ( ( `Rel`.`FKFicheClient` = `FC_PKFicheClient` )
                 AND ( `Rel`.`FKRelIndividu` = 3 ) )
        GROUP  BY `Rel`.`FKRelIndividu`)                                                                       AS `Cli_Conjoint`"";"

        ' Ends with the FROM clause and the dynamic assembly. Every join is LEFT, so each
        ' FicheClient row survives unmatched references with NULL columns. The Con join, however,
        ' repeats a fiche once for each client on it with FKRelIndividu 3, while Cli_Conjoint
        ' lists all of them in one string. Owner joins on ABS(FKEmployerOuvertPar), so negative
        ' values still find the employer, and Owner_Name then adds its bracketed suffix. pWhere,
        ' pGroup and pOrder are appended in that order with spaces between them, so each must
        ' carry its own keyword or be empty, and none may be NULL.
        sqlString &= "
        
        SET pRequete = ""FROM   `FicheClient` `FC`
                        LEFT JOIN `Clients` `C`
                          ON `FC`.`FKClient` = `C`.`PKClient`
						LEFT JOIN `Clients` `A`
						  ON `FC`.`FKAssure` = `A`.`PKClient`
						LEFT JOIN `Clients` AS Con
						  ON FC.PKFicheClient = Con.FKFicheClient
						  AND Con.FKRelIndividu = 3
						LEFT JOIN `Employers` `E`
						  ON `E`.`PKEmployer` = `FC`.`FKEmploye`
						LEFT JOIN `Modules` `M`
						  ON `M`.`PkModule` = `FC`.`FKModule`
						LEFT JOIN `Succursales` `S`
						  ON `S`.`ID` = `FC`.`FKSucc`
						LEFT JOIN `Cabinets` `Cab`
						  ON `Cab`.`ID` = `FC`.`FKCabinet`
						LEFT JOIN `LstProffession` `P_Cli`
						  ON `P_Cli`.`PKProfession` = `C`.`Occupation`
						LEFT JOIN `LstSalutation` `Sa_Cli`
						  ON `Sa_Cli`.`Code` = `C`.`CodeSalut`
						LEFT JOIN `LstSalutation` `Sa_Con`
						  ON `Sa_Con`.`Code` = `Con`.`CodeSalut`
						LEFT JOIN `LstStatut` `St_Cli`
						  ON `St_Cli`.`Code` = `C`.`CodeStatut`
						LEFT JOIN `Langues` `Langue`
						  ON `FC`.`FKLangue` = `Langue`.`PKLangue`
						LEFT JOIN `Employers` `Owner`
						  ON `Owner`.`PKEmployer` = ABS(`FC`.`FKEmployerOuvertPar`)
						LEFT JOIN `Categories` `Cat`
						  ON `Cat`.`PKCategorie` = `FC`.`FKCategorie`
						LEFT JOIN `Profils` `Profil`
						  ON `Profil`.`PKProfil` = `FC`.`FKProfil`
						LEFT JOIN `Solicitation` Sol
						  ON Sol.PKSolicitation = FC.`Solicitation`"";
                   
IF TRIM(pChamps) = """" THEN SET @pRequete = CONCAT(""Select "",pChampsDefault,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);
        ELSE SET @pRequete = CONCAT(""Select "",pChamps,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);
        END IF;
          
  PREPARE stmt FROM @pRequete;
  EXECUTE stmt;
END"

        ' Registers the second procedure as SP_V_FicheClientDetail, with the same four TEXT
        ' parameters as SP_V_RapportMoisAnnee, so callers build pWhere, pGroup and pChamps the
        ' same way for both. The definition is the sqlString assembled above. Any edit there must
        ' keep the SET pChampsDefault string closed before SET pRequete begins, and must keep
        ' pChamps, pWhere, pGroup and pOrder named exactly as in RoutineVariables, since the body
        ' refers to them by those names.
        AddToDictio("SP_V_FicheClientDetail", New mEvroren.Routine With {.ChangeTab = False, .RoutineType = e_RoutineType.StoredProc, .RoutineVariables = "(pWhere TEXT,pOrder TEXT,pChamps TEXT,pGroup TEXT)", .RoutineDefinition = sqlString})

        ' Adds BalancePolA0 to Succursales as a nullable TINYINT(1) placed after Actif. Because
        ' the column is declared with DEFAULT 0, MySQL fills the existing branch rows with 0 when
        ' it adds the column, and new rows get 0 unless an insert supplies a value. A row only
        ' holds NULL if something writes NULL into it explicitly.
        mEvroren.G_DBConnection.AddColumnToTable("Succursales", "BalancePolA0", "ALTER TABLE `Succursales` ADD COLUMN `BalancePolA0` TINYINT(1) DEFAULT 0 NULL AFTER `Actif`;", True, "DATABASE()")

        ' Registers the EMailAsked task report. Its Tables text continues SelectColumns into a
        ' UNION of three SELECTs over Taches. Each keeps only the highest PkTache per
        ' NoMemoOriginal, with the chain length NBTache: tasks 10, 14 and 17 on one memo give
        ' PkTache 17 and NBTache 3. ArchiveTache above 0 means completed; 0 with NBTache over 1
        ' means worked on; 0 with NBTache 1 means not touched. VB keeps \' and \r\n as typed, so
        ' MySQL stores a quote and CR LF, while '\\r\\n' is stored as the text \r\n and becomes a
        ' line break only when the stored SQL itself runs.
        mEvroren.G_DBConnection.addRapport("EMailAsked", "insert into `Rapports` (`FKCabinet`, `Ident`, `DescFR`, `DescEN`, `DescTxtFR`, `DescTxtEN`, `ChampsVisibleDefault`, `ChampsTotalDispo`, `SelectColumns`, `Tables`, `Where`, `GroupBy`, `Having`, `Order`, `FooterSum`, `FooterResumeFR`, `FooterResumeEN`, `Filtrer`, `UI`, `DateDefault`, `TypeRapport`, `ChampGLGestionName`, `ChampSuccName`, `ChampModuleName`, `ChampDateEffName`, `ChampDateEchName`, `ChampDateOpName`, `ChampDatePerName`, `ChampFKProdName`, `ChampFKUserName`, `ChampFKCategorieClient`, `ChampFKStatusPoliceName`, `ChampFKCIeName`, `ChampFKGenreName`, `ChampFKCodeSousCodeName`, `ChampChoixAgenceDirect`, `ChampFKLstCommissionPaye`, `ShowInRapportWindow`, `SpecialVisualize`, `ShowRowLine`, `TypeDeRapport`, `WhereFinDeMois`, `Comptabilite`, `ChartLstColName`, `ChartLstName`, `ChartDisplay`, `ChartLstNameEN`, `ChartDisplayEN`, `Actif`, `Updatedate`) " & vbCrLf &
            "values('0','EMailAsked','Tâche demandé','Task reply asked','Tâche demandé','Task reply asked'," &
            "'PkTache,NBTache,Contenu,LastUserName,DateHeureCreation,DatePour,StateFR,StateEN','PkTache,NBTache,Contenu,LastUserName,DateHeureCreation,DatePour,StateFR,StateEN'," &
            "'T.`PkTache`,\r\nNBTache,\r\nIF(T.IsQuestionnaire,REPLACE(REPLACE(T.Contenu,\'æ\',\' : \'),CHAR(8),\'\\r\\n\'),T.Contenu) AS Contenu,\r\nCONCAT(TRIM(IFNULL(E.Prenom,\'\')), \' \', TRIM(IFNULL(E.Nom,\'\'))) AS LastUserName,\r\nT.DateHeureCreation,\r\nT.DatePour,\r\n\'Complété\' AS StateFR,\r\n\'Completed\' AS StateEN'," &
            "'Taches AS T\r\nJOIN (SELECT MAX(PkTache) AS PkTache, COUNT(*) AS NBTache\r\n" & vbTab & "FROM Taches\r\n" & vbTab & "GROUP BY NoMemoOriginal) AS TT\r\n  ON TT.PkTache = T.PkTache\r\nJOIN Employers AS E\r\n  ON E.PKEmployer = T.`FkEmployerDeQui`\r\nWHERE InformWhenCompleted = {1}\r\nAND ArchiveTache > 0\r\n{0}\r\nUNION\r\n" &
            "SELECT T.`PkTache`,\r\nNBTache,\r\nIF(T.IsQuestionnaire,REPLACE(REPLACE(T.Contenu,\'æ\',\' : \'),CHAR(8),\'\\r\\n\'),T.Contenu) AS Contenu,\r\nCONCAT(TRIM(IFNULL(E.Prenom,\'\')), \' \', TRIM(IFNULL(E.Nom,\'\'))) AS LastUserName,\r\nT.DateHeureCreation,\r\nT.DatePour,\r\n\'Travaillié dessus\' AS StateFR,\r\n\'Worked on\' AS StateEN\r\nFROM Taches AS T\r\nJOIN (SELECT MAX(PkTache) AS PkTache, COUNT(*) AS NBTache\r\n" & vbTab & "FROM Taches\r\n" & vbTab & "GROUP BY NoMemoOriginal) AS TT\r\n  ON TT.PkTache = T.PkTache\r\nJOIN Employers AS E\r\n  ON E.PKEmployer = T.`FkEmployerDeQui`\r\nWHERE InformWhenCompleted = {1}\r\nAND ArchiveTache = 0 AND NBTache > 1\r\n{0}\r\nUNION\r\n" &
            "SELECT T.`PkTache`,\r\nNBTache,\r\nIF(T.IsQuestionnaire,REPLACE(REPLACE(T.Contenu,\'æ\',\' : \'),CHAR(8),\'\\r\\n\'),T.Contenu) AS Contenu,\r\nCONCAT(TRIM(IFNULL(E.Prenom,\'\')), \' \', TRIM(IFNULL(E.Nom,\'\'))) AS LastUserName,\r\nT.DateHeureCreation,\r\nT.DatePour,\r\n\'Non touché\' AS StateFR,\r\n\'Not touched\' AS StateEN\r\nFROM Taches AS T\r\nJOIN (SELECT MAX(PkTache) AS PkTache, COUNT(*) AS NBTache\r\n" & vbTab & "FROM Taches\r\n" & vbTab & "GROUP BY NoMemoOriginal) AS TT\r\n  ON TT.PkTache = T.PkTache\r\nJOIN Employers AS E\r\n  ON E.PKEmployer = T.`FkEmployerDeQui`\r\nWHERE InformWhenCompleted = {1}\r\nAND ArchiveTache = 0 AND NBTache = 1\r\n{0}'," &
            "NULL,NULL,NULL,NULL,NULL,NULL,NULL,NULL,'Date,DateOp,DatePer','ChampDatePerName','Evroren',NULL,NULL,NULL,NULL,NULL,'T.DateHeureCreation','T.DatePour',NULL,NULL,NULL,NULL,NULL,NULL,NULL,NULL,NULL,'1','Task','0','Producteur',NULL,'0',NULL,NULL,NULL,NULL,NULL,'1','2017-05-01 11:53:11');")

        ' Registers NewNQoteSom, a per-producer summary grouped by P.FKEmployer. Operations coded
        ' Q, P or N are matched to their policy. OO looks for an N operation on the same policy
        ' whose SousCode is not C, which counts the policy as sold. Policies that have a DUP or
        ' DEP operation with SousCode P are dropped through OD.PkOperation IS NULL, and the inner
        ' join to lstStatusPolice drops policies without a status row. TauxVente is Vendu over
        ' NbPolice times 100, so 3 of 12 gives 25. PrimeVendu divides summed OO.MontantBrut by
        ' distinct operations, so 4500 over 9 gives 500.00. Whatever replaces {0} follows AND and
        ' must be a condition.
        mEvroren.G_DBConnection.addRapport("NewNQoteSom", "insert into `Rapports` (`FKCabinet`, `Ident`, `DescFR`, `DescEN`, `DescTxtFR`, `DescTxtEN`, `ChampsVisibleDefault`, `ChampsTotalDispo`, `SelectColumns`, `Tables`, `Where`, `GroupBy`, `Having`, `Order`, `FooterSum`, `FooterResumeFR`, `FooterResumeEN`, `Filtrer`, `UI`, `DateDefault`, `TypeRapport`, `ChampGLGestionName`, `ChampSuccName`, `ChampModuleName`, `ChampDateEffName`, `ChampDateEchName`, `ChampDateOpName`, `ChampDatePerName`, `ChampFKProdName`, `ChampFKUserName`, `ChampFKCategorieClient`, `ChampFKStatusPoliceName`, `ChampFKCIeName`, `ChampFKGenreName`, `ChampFKCodeSousCodeName`, `ChampChoixAgenceDirect`, `ChampFKLstCommissionPaye`, `ShowInRapportWindow`, `SpecialVisualize`, `ShowRowLine`, `TypeDeRapport`, `WhereFinDeMois`, `Comptabilite`, `ChartLstColName`, `ChartLstName`, `ChartDisplay`, `ChartLstNameEN`, `ChartDisplayEN`, `Actif`, `Updatedate`) " & vbCrLf &
            "values('0','NewNQoteSom','Sommaire - Nouvelle et cotation non vendu par producteur','Summary - New and quote not sold(producer)','Sommaire - Nouvelle et cotation non vendu par producteur','Summary - New and quote not sold(producer)'," &
            "'PrimePasVendu,PrimeVendu,Vendu,NbPolice,TauxVente,NomProd','PrimePasVendu,PrimeVendu,Vendu,NbPolice,TauxVente,NomProd'," &
            "'O.PkOperation,\r\nSUM(IF(OO.PkOperation IS NULL, P.PrimeTotal, 0.00)) AS PrimePasVendu, \r\nROUND(SUM(IFNULL(OO.MontantBrut,0)) / COUNT(DISTINCT O.PkOperation),2) AS PrimeVendu, \r\nSUM(IF(OO.PkOperation IS NOT NULL,1,0)) AS Vendu, \r\nCOUNT(O.`PkOperation`) AS NbPolice,\r\n(SUM(IF(OO.PkOperation IS NOT NULL,1,0)) / COUNT(O.`PkOperation`))*100 AS TauxVente, \r\nTRIM(CONCAT(TRIM(IFNULL(EPQ.Prenom,\'\')), \' \',TRIM(IFNULL(EPQ.Nom,\'\')))) AS NomProd'," &
            "'Operation AS O \r\nJOIN Polices AS P \r\n  ON P.FKFicheClient = O.FKClient \r\n  AND P.PoliceNum = O.FkPolice \r\nLEFT JOIN Operation AS OO \r\n  ON OO.FKClient = O.FKClient \r\n  AND OO.FkPolice = O.FkPolice \r\n  AND OO.Code = \'N\' \r\n  AND OO.SousCode <> \'C\' \r\nLEFT JOIN Operation AS OD \r\n  ON OD.FKClient = O.FKClient \r\n  AND OD.FkPolice = O.FkPolice \r\n  AND OD.Code IN (\'DUP\',\'DEP\') \r\n  AND OD.SousCode = \'P\' \r\nLEFT JOIN Employers AS EPQ \r\n  ON EPQ.PKEmployer = P.FKEmployer \r\nJOIN lstStatusPolice AS LSP \r\n  ON LSP.PKStatusPolice = P.FKStatusPolice \r\nLEFT JOIN `Classes`AS CL ON CL.`PKClasse` = O.FKClasse \r\nLEFT JOIN CieDetails AS CiQ ON CiQ.PKCieDetail = O.FKCie \r\nLEFT JOIN CieDetails AS CiV ON CiV.PKCieDetail = OO.FKCie \r\nWHERE O.Code IN (\'Q\',\'P\',\'N\') \r\n   AND OD.PkOperation IS NULL \r\n   AND {0}\r\nGROUP BY P.FKEmployer'," &
            "NULL,NULL,NULL,NULL,NULL,NULL,NULL,NULL,'Date,DateEch,DateEff,DateOp,DatePer,Producteur,TypePol','ChampDatePerName','Evroren',NULL,'O.FKSuccursale','O.FKModule','O.DateEff','P.DateEcheance','O.DateOp','O.DatePeriode','P.FKEmployer','O.PKUser',NULL,NULL,'O.FKCie','O.FKGenre','O.FKCodeSousCode" & vbTab & "','O.TypePol',NULL,'1','WhereFormat','0','Producteur',NULL,'0',NULL,NULL,NULL,NULL,NULL,'1','2017-05-16 09:01:43');")

        ' Adds a nullable TEXT column, InfoSuplementaire, to GLEmployer, placed after NAS. It is
        ' the last schema change before the Licences stamp below. Like the other two column
        ' additions, it goes through AddColumnToTable with the table name, the column name and the
        ' full ALTER statement, so changing the column's type or position means editing that
        ' statement text.
        mEvroren.G_DBConnection.AddColumnToTable("GLEmployer", "InfoSuplementaire", "ALTER TABLE `GLEmployer` ADD COLUMN `InfoSuplementaire` TEXT CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `NAS`;", True, "DATABASE()")

        ' Sets FinishedUpdateFor to 1.13 on every Licences row, since the UPDATE has no WHERE
        ' clause. It is the last statement of the sub, so it runs only after every call above has
        ' returned without throwing. An exception in any earlier step leaves the previous
        ' FinishedUpdateFor value in place. Any new step for this batch must therefore go above
        ' this line, so that the stamp is still written only after that step has run.
        mEvroren.G_DBConnection.ExecuteNonQueryDistant("UPDATE Licences SET FinishedUpdateFor = 1.13;")
    End Sub
End Module
