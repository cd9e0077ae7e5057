' Brings the GL accounting schema to the layout in which GLCode has a FKGLCompteBancaire column.
' It checks INFORMATION_SCHEMA, and when that column is missing it drops every base table whose
' name starts with GL and rebuilds the whole set from inline DDL. The single routine works only
' through the shared G_DBConnection: a scalar probe decides whether to rebuild, a data table lists
' what to drop, CreateTableWhitSql builds each table, ExecuteNonQueryDistant loads the lookup
' rows, and a last call installs a trigger on GLGestion. Order matters only where the SQL depends
' on it: each seed insert follows its own table's CREATE, and the trigger comes after GLGestion
' and GLCode exist. After a complete rebuild the probe finds the column, so later runs skip the
' whole block.
Imports BelmeRen.FonctionCSharp
Partial Public Module Changement_1_10

    ''' <summary>
    ''' Takes no arguments and returns nothing. Its only input is the current database state read
    ''' through G_DBConnection, and its effect is either nothing or a full drop and rebuild of the
    ''' GL tables.
    ''' </summary>
    Private Sub ChangementGL()
        ' Used only inside the rebuild branch, to hold the list of GL base tables found in the
        ' current schema before they are dropped.
        Dim oDt As cEvrorenDataTable

        ' The column probe is the upgrade marker. COUNT(*) gives 1 when GLCode already has
        ' FKGLCompteBancaire, and then nothing runs. It gives 0 when the column is absent, and
        ' also when GLCode does not exist at all, so a fresh schema takes the same rebuild path.
        ' The probe is limited to DATABASE(), so tables with the same name in other schemas have
        ' no effect. If the rebuild stops after GLCode is dropped but before it is recreated, the
        ' next run sees 0 again and repeats the whole drop and rebuild.
        If G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM INFORMATION_SCHEMA.`COLUMNS` WHERE table_name = 'GLCode' AND table_schema = DATABASE() AND column_name = 'FKGLCompteBancaire';") = 0 Then
            'Reinstallation du maudit systeme
            oDt = G_DBConnection.GetDataTable("SELECT table_name FROM INFORMATION_SCHEMA.`TABLES` WHERE table_schema = DATABASE() AND table_type = 'BASE TABLE' AND table_name LIKE 'GL%'", False)
            ' Each row carries one table name. When the schema has no GL base tables the loop does
            ' nothing, and the CREATE statements below run against an empty slate.
            For Each oDr As System.Data.DataRow In oDt.Rows
                ' The name is wrapped in backticks so that the value read from INFORMATION_SCHEMA
                ' is used as an identifier. Every matching table is dropped with its rows, and
                ' only base tables are listed, so views whose names start with GL are left in
                ' place. None of the CREATE statements below declares a FOREIGN KEY, so the drop
                ' order and the creation order do not matter for the new tables.
                G_DBConnection.ExecuteNonQueryDistant(String.Format("DROP TABLE `{0}`", oDr("table_name")))
            Next
            ' Each GLCar row has three signed pairs per age bucket (90, 60 and 30) plus a current
            ' bucket: a positive column, a negative column and a balance column, all
            ' decimal(12,2). The largest value each can hold is 9,999,999,999.99.
            ' AUTO_INCREMENT=847 sets the counter, so the first row inserted without an explicit
            ' key gets 847.
            G_DBConnection.CreateTableWhitSql("GLCar", "CREATE TABLE `GLCar` (
  `PKGLCar` int(11) NOT NULL AUTO_INCREMENT,
  `FKEmploye` int(11) DEFAULT NULL,
  `FKPourEntity` int(11) DEFAULT NULL,
  `PourEntityName` varchar(150) COLLATE utf8_unicode_ci DEFAULT NULL,
  `Solde` decimal(12,2) DEFAULT NULL,
  `90Pos` decimal(12,2) DEFAULT NULL,
  `90Neg` decimal(12,2) DEFAULT NULL,
  `Solde90` decimal(12,2) DEFAULT NULL,
  `60Pos` decimal(12,2) DEFAULT NULL,
  `60Neg` decimal(12,2) DEFAULT NULL,
  `Solde60` decimal(12,2) DEFAULT NULL,
  `30Pos` decimal(12,2) DEFAULT NULL,
  `30Neg` decimal(12,2) DEFAULT NULL,
  `Solde30` decimal(12,2) DEFAULT NULL,
  `CurrentPos` decimal(12,2) DEFAULT NULL,
  `CurrentNeg` decimal(12,2) DEFAULT NULL,
  `SoldeCurrent` decimal(12,2) DEFAULT NULL,
  PRIMARY KEY (`PKGLCar`)
) ENGINE=InnoDB AUTO_INCREMENT=847 DEFAULT CHARSET=utf8 COLLATE=utf8_unicode_ci", "0", "DATABASE()")
            ' PourEntityType is an enum limited to Client, Employer and Fournisseur, and
            ' TypeCheque is limited to Normal and Paye. FKChequeOri defaults to 0 instead of NULL
            ' when an insert omits it. FKPourEntity, OrderTo, Date and NoCheque are NOT NULL with
            ' no default, so inserts are expected to provide them.
            G_DBConnection.CreateTableWhitSql("GLCheque", "CREATE TABLE `GLCheque` (
  `PKGLCheque` int(11) NOT NULL AUTO_INCREMENT,
  `FKPourEntity` int(11) NOT NULL,
  `FKGLTransaction` varchar(200) COLLATE utf8_unicode_ci DEFAULT NULL,
  `FKChequeOri` int(11) DEFAULT '0',
  `PourEntityType` enum('Client','Employer','Fournisseur') COLLATE utf8_unicode_ci NOT NULL,
  `OrderTo` varchar(500) COLLATE utf8_unicode_ci NOT NULL,
  `Date` date NOT NULL,
  `DateImpression` datetime DEFAULT NULL,
  `Amount` decimal(12,2) DEFAULT NULL,
  `NoCheque` int(11) NOT NULL,
  `Rue` varchar(200) COLLATE utf8_unicode_ci DEFAULT NULL,
  `App` varchar(100) COLLATE utf8_unicode_ci DEFAULT NULL,
  `Ville` varchar(150) COLLATE utf8_unicode_ci DEFAULT NULL,
  `Province` varchar(100) COLLATE utf8_unicode_ci DEFAULT NULL,
  `CodePostal` varchar(20) COLLATE utf8_unicode_ci DEFAULT NULL,
  `TypeCheque` enum('Normal','Paye') COLLATE utf8_unicode_ci DEFAULT NULL,
  PRIMARY KEY (`PKGLCheque`)
) ENGINE=InnoDB AUTO_INCREMENT=28 DEFAULT CHARSET=utf8 COLLATE=utf8_unicode_ci", "0", "DATABASE()")
            ' This is the table the probe above inspects, so its definition must keep
            ' FKGLCompteBancaire, or every later run would drop and rebuild the GL tables again.
            ' FKTypeCode defaults to 1, which matches the first GLCodeType row seeded below.
            ' Active defaults to 1. IsDebit and IsBankAccount default to 0, so a code inserted
            ' without them is treated as active, non-debit and not a bank account.
            G_DBConnection.CreateTableWhitSql("GLCode", "CREATE TABLE `GLCode` (
  `PKGLCode` int(11) NOT NULL AUTO_INCREMENT,
  `FKGLGestion` int(11) DEFAULT NULL,
  `Code` int(11) DEFAULT NULL,
  `Name` varchar(45) COLLATE utf8_unicode_ci DEFAULT NULL,
  `Note` text COLLATE utf8_unicode_ci,
  `IsDebit` tinyint(1) NOT NULL DEFAULT '0',
  `IsBankAccount` tinyint(1) NOT NULL DEFAULT '0',
  `FKGLCompteBancaire` int(11) DEFAULT NULL,
  `NomSuccursale` varchar(150) COLLATE utf8_unicode_ci DEFAULT NULL,
  `NoSuccursale` varchar(20) COLLATE utf8_unicode_ci DEFAULT NULL,
  `NoCompte` varchar(40) COLLATE utf8_unicode_ci DEFAULT NULL,
  `FKGLTypeCompte` int(11) DEFAULT NULL,
  `PageDacceuil` varchar(150) COLLATE utf8_unicode_ci DEFAULT NULL,
  `OperBanc` varchar(150) COLLATE utf8_unicode_ci DEFAULT NULL,
  `BenificeNonRep` tinyint(1) DEFAULT '0',
  `BenificeExp` tinyint(1) DEFAULT '0',
  `FKCode` int(11) DEFAULT NULL,
  `SousTotalDe` smallint(5) DEFAULT '0',
  `SousTotalA` smallint(5) DEFAULT '0',
  `DeepLevel` int(11) DEFAULT '0',
  `DeepPrequel` varchar(1000) COLLATE utf8_unicode_ci DEFAULT '',
  `IncludeInSousTotal` tinyint(1) DEFAULT '0',
  `FKTypeCode` int(11) NOT NULL DEFAULT '1',
  `Active` tinyint(1) NOT NULL DEFAULT '1',
  PRIMARY KEY (`PKGLCode`)
) ENGINE=InnoDB AUTO_INCREMENT=567 DEFAULT CHARSET=utf8 COLLATE=utf8_unicode_ci", "0", "DATABASE()")
            ' The composite primary key allows each pair of account and total account only once. A
            ' second insert of the same pair fails instead of doubling the total. Both columns
            ' default to 0.
            G_DBConnection.CreateTableWhitSql("GLCodeGroupTotal", "CREATE TABLE `GLCodeGroupTotal` (
  `FKCode` int(11) NOT NULL DEFAULT '0' COMMENT 'No de compte',
  `FKCodeTotal` int(11) NOT NULL DEFAULT '0' COMMENT 'No de compte pour total',
  PRIMARY KEY (`FKCode`,`FKCodeTotal`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8 COLLATE=utf8_unicode_ci COMMENT='Table d''association des compte pour totaux'", "0", "DATABASE()")
            ' PKGLCodeType has no AUTO_INCREMENT and defaults to 0, so every type row needs an
            ' explicit key. The seed below supplies keys 1 to 6.
            G_DBConnection.CreateTableWhitSql("GLCodeType", "CREATE TABLE `GLCodeType` (
  `PKGLCodeType` int(11) NOT NULL DEFAULT '0',
  `NameFR` varchar(150) COLLATE utf8_unicode_ci DEFAULT NULL,
  `NameEN` varchar(150) COLLATE utf8_unicode_ci DEFAULT NULL,
  PRIMARY KEY (`PKGLCodeType`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8 COLLATE=utf8_unicode_ci", "0", "DATABASE()")
            ' The string holds six INSERT statements separated by semicolons, so all six rows are
            ' stored only if the call runs the whole batch. Each row gives a French and an English
            ' label. Key 1 is the value GLCode.FKTypeCode falls back to, and the trigger at the
            ' end of this routine uses it too.
            G_DBConnection.ExecuteNonQueryDistant("insert into `GLCodeType` (`PKGLCodeType`, `NameFR`, `NameEN`) values('1','Entête de groupe','Group header');
insert into `GLCodeType` (`PKGLCodeType`, `NameFR`, `NameEN`) values('2','Compte','Account');
insert into `GLCodeType` (`PKGLCodeType`, `NameFR`, `NameEN`) values('3','Sous-Total','Sub-total');
insert into `GLCodeType` (`PKGLCodeType`, `NameFR`, `NameEN`) values('4','Compte autonome','Self account');
insert into `GLCodeType` (`PKGLCodeType`, `NameFR`, `NameEN`) values('5','Total de groupe','Group total');
insert into `GLCodeType` (`PKGLCodeType`, `NameFR`, `NameEN`) values('6','Compte Bénéfices','Income acount');")
            ' One row per configuration. Every Compte* column is a plain int with no declared key
            ' to GLCode. The five payroll rate columns (TauxAE, TauxRRQ, TauxFSSQ, TauxRQAP,
            ' TauxCSST) are NOT NULL with a default of 1.00. TauxTPS and TauxTVQ are decimal(7,5)
            ' with a default of 0, so they store five decimal places (for example 0.05000) and can
            ' go up to 99.99999. CompteARecevoir is NOT NULL with no default and must be supplied
            ' on insert.
            G_DBConnection.CreateTableWhitSql("GLConfiguration", "CREATE TABLE `GLConfiguration` (
  `PKGLConfiguration` int(11) NOT NULL AUTO_INCREMENT,
  `FKGLGestion` int(11) DEFAULT NULL,
  `ComptePayeClientRegulier` int(11) DEFAULT NULL,
  `ComptePayeAETotal` int(11) DEFAULT NULL,
  `ComptePayeAEEmployeur` int(11) DEFAULT NULL,
  `ComptePayeImpotFedTotal` int(11) DEFAULT NULL,
  `ComptePayeImpotFedEmployeur` int(11) DEFAULT NULL,
  `ComptePayeRRQTotal` int(11) DEFAULT NULL,
  `ComptePayeRRQEmployeur` int(11) DEFAULT NULL,
  `ComptePayeImpotProvTotal` int(11) DEFAULT NULL,
  `ComptePayeImpotProvEmployeur` int(11) DEFAULT NULL,
  `ComptePayeFSSQTotal` int(11) DEFAULT NULL,
  `ComptePayeFSSQEmployeur` int(11) DEFAULT NULL,
  `ComptePayeRQAPTotal` int(11) DEFAULT NULL,
  `ComptePayeRQAPEmployeur` int(11) DEFAULT NULL,
  `ComptePayeCSSTTotal` int(11) DEFAULT NULL,
  `ComptePayeCSSTEmployeur` int(11) DEFAULT NULL,
  `CompteDepotDefault` int(11) DEFAULT NULL,
  `CodeSourcePaye` int(11) DEFAULT NULL,
  `CompteARecevoir` int(11) NOT NULL,
  `CompteFournisseurSource` int(11) DEFAULT NULL,
  `CompteTPSCharge` int(11) DEFAULT NULL,
  `CompteTPSPaye` int(11) DEFAULT NULL,
  `CompteTVQCharge` int(11) DEFAULT NULL,
  `CompteTVQPaye` int(11) DEFAULT NULL,
  `TauxAE` decimal(12,2) NOT NULL DEFAULT '1.00',
  `TauxRRQ` decimal(12,2) NOT NULL DEFAULT '1.00',
  `TauxFSSQ` decimal(12,2) NOT NULL DEFAULT '1.00',
  `TauxRQAP` decimal(12,2) NOT NULL DEFAULT '1.00',
  `TauxCSST` decimal(12,2) NOT NULL DEFAULT '1.00',
  `NoTPS` varchar(30) COLLATE utf8_unicode_ci DEFAULT NULL,
  `NoTVQ` varchar(30) COLLATE utf8_unicode_ci DEFAULT NULL,
  `TauxTPS` decimal(7,5) DEFAULT '0.00000',
  `TauxTVQ` decimal(7,5) DEFAULT '0.00000',
  PRIMARY KEY (`PKGLConfiguration`)
) ENGINE=InnoDB AUTO_INCREMENT=4 DEFAULT CHARSET=utf8 COLLATE=utf8_unicode_ci", "0", "DATABASE()")
            ' The secondary key TypeCompte on (FKGLGestion, FKGLConfigurationPayeTypeCompte)
            ' speeds up lookups by those two columns together, or by FKGLGestion alone as the
            ' leftmost part. It is not UNIQUE, so duplicate pairs are accepted.
            G_DBConnection.CreateTableWhitSql("GLConfigurationPaye", "CREATE TABLE `GLConfigurationPaye` (
  `PKConfigurationPaye` int(11) NOT NULL AUTO_INCREMENT,
  `FKGLGestion` int(11) DEFAULT NULL,
  `FKGLCode` int(11) DEFAULT NULL,
  `FKGLConfigurationPayeTypeCompte` int(11) NOT NULL,
  PRIMARY KEY (`PKConfigurationPaye`),
  KEY `TypeCompte` (`FKGLGestion`,`FKGLConfigurationPayeTypeCompte`)
) ENGINE=InnoDB AUTO_INCREMENT=78 DEFAULT CHARSET=utf8 COLLATE=utf8_unicode_ci", "0", "DATABASE()")

            ' SectionPaye is an enum limited to Benefice, Autres and RetenuesEtDroits, and the
            ' seed below uses all three. Active defaults to 0 here, unlike most Active columns in
            ' this schema, so the seed sets it on every row explicitly. AUTO_INCREMENT=23 follows
            ' the last seeded key of 22.
            G_DBConnection.CreateTableWhitSql("GLConfigurationPayeTypeCompte", "CREATE TABLE `GLConfigurationPayeTypeCompte` (
  `PKGLConfigurationPayeTypeCompte` int(11) NOT NULL AUTO_INCREMENT,
  `DescFR` varchar(80) COLLATE utf8_unicode_ci DEFAULT NULL,
  `DescEN` varchar(80) COLLATE utf8_unicode_ci DEFAULT NULL,
  `SectionPaye` enum('Benefice','Autres','RetenuesEtDroits') COLLATE utf8_unicode_ci DEFAULT NULL,
  `Active` tinyint(4) NOT NULL DEFAULT '0',
  PRIMARY KEY (`PKGLConfigurationPayeTypeCompte`)
) ENGINE=InnoDB AUTO_INCREMENT=23 DEFAULT CHARSET=utf8 COLLATE=utf8_unicode_ci", "0", "DATABASE()")
            ' NAS is varbinary(128), so it holds raw bytes rather than text. TauxVacance is
            ' decimal(3,1) with a default of 4.0, which allows values up to 99.9. The three
            ' Deduction* flags and Actif default to 1, so an employee inserted without them is
            ' active and has all three deductions enabled.
            G_DBConnection.CreateTableWhitSql("GLEmployer", "CREATE TABLE `GLEmployer` (
  `PKGLEmployer` int(11) NOT NULL AUTO_INCREMENT,
  `FKGLGestion` int(11) DEFAULT NULL,
  `Nom` varchar(150) COLLATE utf8_unicode_ci DEFAULT NULL,
  `Prenom` varchar(150) COLLATE utf8_unicode_ci DEFAULT NULL,
  `Rue` varchar(200) COLLATE utf8_unicode_ci DEFAULT NULL,
  `App` varchar(100) COLLATE utf8_unicode_ci DEFAULT NULL,
  `Ville` varchar(150) COLLATE utf8_unicode_ci DEFAULT NULL,
  `Province` varchar(100) COLLATE utf8_unicode_ci DEFAULT NULL,
  `CodePostal` varchar(20) COLLATE utf8_unicode_ci DEFAULT NULL,
  `Telpersonnel` varchar(20) COLLATE utf8_unicode_ci DEFAULT NULL,
  `TelUrgence` varchar(20) COLLATE utf8_unicode_ci DEFAULT NULL,
  `eMail` varchar(200) COLLATE utf8_unicode_ci DEFAULT NULL,
  `NAS` varbinary(128) DEFAULT NULL,
  `DateNaissance` date DEFAULT NULL,
  `DateHired` date DEFAULT NULL,
  `DateFired` date DEFAULT NULL,
  `DeductionAE` tinyint(1) DEFAULT '1',
  `DeductionRRQ` tinyint(1) DEFAULT '1',
  `DeductionRQAP` tinyint(1) DEFAULT '1',
  `TauxVacance` decimal(3,1) DEFAULT '4.0',
  `TauxCSST` decimal(5,2) DEFAULT '0.00',
  `ImpotAddFed` decimal(5,2) DEFAULT NULL,
  `ImpotAddprov` decimal(5,2) DEFAULT NULL,
  `ImpotAutreIndFed` decimal(12,2) DEFAULT NULL,
  `ImpotAutreIndProv` decimal(12,2) DEFAULT NULL,
  `ImpotAutreNonIndFed` decimal(12,2) DEFAULT NULL,
  `ImpotAutreNonIndProv` decimal(12,2) DEFAULT NULL,
  `Actif` tinyint(1) DEFAULT '1',
  PRIMARY KEY (`PKGLEmployer`)
) ENGINE=InnoDB AUTO_INCREMENT=15 DEFAULT CHARSET=utf8 COLLATE=utf8_unicode_ci", "0", "DATABASE()")

            ' This seed needs only GLConfigurationPayeTypeCompte to exist, so it runs safely after
            ' GLEmployer is created. It is a batch of 22 semicolon-separated INSERTs with explicit
            ' keys 1 to 22. Rows 12, 13 and 15 are stored with Active 0 and the others with 1.
            ' Keys 14 and 21 share the French label Maladie but sit in different sections,
            ' Benefice and Autres, so code that needs one of them should select by key rather than
            ' by label.
            G_DBConnection.ExecuteNonQueryDistant("insert into `GLConfigurationPayeTypeCompte` (`PKGLConfigurationPayeTypeCompte`, `DescFR`, `DescEN`, `SectionPaye`, `Active`) values('1','Vacance','Vacation','Benefice','1');
insert into `GLConfigurationPayeTypeCompte` (`PKGLConfigurationPayeTypeCompte`, `DescFR`, `DescEN`, `SectionPaye`, `Active`) values('2','Avance','Avance','Autres','1');
insert into `GLConfigurationPayeTypeCompte` (`PKGLConfigurationPayeTypeCompte`, `DescFR`, `DescEN`, `SectionPaye`, `Active`) values('3','Avantage','Avantage','Autres','1');
insert into `GLConfigurationPayeTypeCompte` (`PKGLConfigurationPayeTypeCompte`, `DescFR`, `DescEN`, `SectionPaye`, `Active`) values('4','Vac. Cumul.','Vac. Cumul.','Autres','1');
insert into `GLConfigurationPayeTypeCompte` (`PKGLConfigurationPayeTypeCompte`, `DescFR`, `DescEN`, `SectionPaye`, `Active`) values('5','Vac. Payées','Vac. Payées','Autres','1');
insert into `GLConfigurationPayeTypeCompte` (`PKGLConfigurationPayeTypeCompte`, `DescFR`, `DescEN`, `SectionPaye`, `Active`) values('6','Syndicat','Syndicat','RetenuesEtDroits','1');
insert into `GLConfigurationPayeTypeCompte` (`PKGLConfigurationPayeTypeCompte`, `DescFR`, `DescEN`, `SectionPaye`, `Active`) values('7','REER','REER','RetenuesEtDroits','1');
insert into `GLConfigurationPayeTypeCompte` (`PKGLConfigurationPayeTypeCompte`, `DescFR`, `DescEN`, `SectionPaye`, `Active`) values('8','Médical','Médical','RetenuesEtDroits','1');
insert into `GLConfigurationPayeTypeCompte` (`PKGLConfigurationPayeTypeCompte`, `DescFR`, `DescEN`, `SectionPaye`, `Active`) values('9','JR. Maladie','JR. Maladie','RetenuesEtDroits','1');
insert into `GLConfigurationPayeTypeCompte` (`PKGLConfigurationPayeTypeCompte`, `DescFR`, `DescEN`, `SectionPaye`, `Active`) values('10','Idemn. jrs','Idem. jrs','RetenuesEtDroits','1');
insert into `GLConfigurationPayeTypeCompte` (`PKGLConfigurationPayeTypeCompte`, `DescFR`, `DescEN`, `SectionPaye`, `Active`) values('11','Autre','Autre','RetenuesEtDroits','1');
insert into `GLConfigurationPayeTypeCompte` (`PKGLConfigurationPayeTypeCompte`, `DescFR`, `DescEN`, `SectionPaye`, `Active`) values('12','Supplement 2','Supplement 2','Benefice','0');
insert into `GLConfigurationPayeTypeCompte` (`PKGLConfigurationPayeTypeCompte`, `DescFR`, `DescEN`, `SectionPaye`, `Active`) values('13','Ferme','Ferme','Benefice','0');
insert into `GLConfigurationPayeTypeCompte` (`PKGLConfigurationPayeTypeCompte`, `DescFR`, `DescEN`, `SectionPaye`, `Active`) values('14','Maladie','Maladie','Benefice','1');
insert into `GLConfigurationPayeTypeCompte` (`PKGLConfigurationPayeTypeCompte`, `DescFR`, `DescEN`, `SectionPaye`, `Active`) values('15','Revenu 5','Revenu 5','Benefice','0');
insert into `GLConfigurationPayeTypeCompte` (`PKGLConfigurationPayeTypeCompte`, `DescFR`, `DescEN`, `SectionPaye`, `Active`) values('16','Vendeurs','Sales','Benefice','1');
insert into `GLConfigurationPayeTypeCompte` (`PKGLConfigurationPayeTypeCompte`, `DescFR`, `DescEN`, `SectionPaye`, `Active`) values('17','Souscripteur','Souscripteurs','Benefice','1');
insert into `GLConfigurationPayeTypeCompte` (`PKGLConfigurationPayeTypeCompte`, `DescFR`, `DescEN`, `SectionPaye`, `Active`) values('18','Commissions','Commissions','Benefice','1');
insert into `GLConfigurationPayeTypeCompte` (`PKGLConfigurationPayeTypeCompte`, `DescFR`, `DescEN`, `SectionPaye`, `Active`) values('19','Administration','Administration','Benefice','1');
insert into `GLConfigurationPayeTypeCompte` (`PKGLConfigurationPayeTypeCompte`, `DescFR`, `DescEN`, `SectionPaye`, `Active`) values('20','Bureau','Office','Benefice','1');
insert into `GLConfigurationPayeTypeCompte` (`PKGLConfigurationPayeTypeCompte`, `DescFR`, `DescEN`, `SectionPaye`, `Active`) values('21','Maladie','Sick day','Autres','1');
insert into `GLConfigurationPayeTypeCompte` (`PKGLConfigurationPayeTypeCompte`, `DescFR`, `DescEN`, `SectionPaye`, `Active`) values('22','Boni','Bonus','Autres','1');")

            ' One table holds both suppliers and clients, told apart by IsClient, which defaults
            ' to 0. IsPersonne defaults to 0 and Actif to 1, so a row inserted with none of the
            ' three flags is an active supplier that is not a person.
            G_DBConnection.CreateTableWhitSql("GLFournisseurClient", "CREATE TABLE `GLFournisseurClient` (
  `PKGLFournisseurClient` int(11) NOT NULL AUTO_INCREMENT,
  `FKGLGestion` int(11) DEFAULT NULL,
  `Name` varchar(75) COLLATE utf8_unicode_ci DEFAULT NULL,
  `NoTps` varchar(45) COLLATE utf8_unicode_ci DEFAULT NULL,
  `NoTvq` varchar(45) COLLATE utf8_unicode_ci DEFAULT NULL,
  `Rue` varchar(200) COLLATE utf8_unicode_ci DEFAULT NULL,
  `App` varchar(20) COLLATE utf8_unicode_ci DEFAULT NULL,
  `Ville` varchar(80) COLLATE utf8_unicode_ci DEFAULT NULL,
  `Province` varchar(50) COLLATE utf8_unicode_ci DEFAULT NULL,
  `CodePostal` varchar(20) COLLATE utf8_unicode_ci DEFAULT NULL,
  `NoTelephone` varchar(20) COLLATE utf8_unicode_ci DEFAULT NULL,
  `NoFax` varchar(20) COLLATE utf8_unicode_ci DEFAULT NULL,
  `Site` varchar(80) COLLATE utf8_unicode_ci DEFAULT NULL,
  `Courriel` varchar(120) COLLATE utf8_unicode_ci DEFAULT NULL,
  `PersonneRessource` varchar(200) COLLATE utf8_unicode_ci DEFAULT NULL,
  `IsPersonne` tinyint(1) NOT NULL DEFAULT '0',
  `IsClient` tinyint(1) DEFAULT '0',
  `Actif` tinyint(1) NOT NULL DEFAULT '1',
  PRIMARY KEY (`PKGLFournisseurClient`)
) ENGINE=InnoDB AUTO_INCREMENT=153 DEFAULT CHARSET=utf8 COLLATE=utf8_unicode_ci", "0", "DATABASE()")
            ' Each row inserted here fires the GLGestion_AfterInsert trigger created at the end of
            ' this routine, which adds five starting GLCode rows for the new PKGLGestion. Table
            ' creation must therefore come before the trigger, because CREATE TRIGGER needs its
            ' table to exist.
            G_DBConnection.CreateTableWhitSql("GLGestion", "CREATE TABLE `GLGestion` (
  `PKGLGestion` int(11) NOT NULL AUTO_INCREMENT,
  `NomFR` varchar(50) COLLATE utf8_unicode_ci DEFAULT NULL,
  `NomEN` varchar(50) COLLATE utf8_unicode_ci DEFAULT NULL,
  `AssociationSucc` varchar(100) COLLATE utf8_unicode_ci DEFAULT NULL,
  `DateFiscalDebut` date DEFAULT NULL,
  `DateFiscalFin` date DEFAULT NULL,
  `Active` tinyint(1) DEFAULT '1',
  PRIMARY KEY (`PKGLGestion`)
) ENGINE=InnoDB AUTO_INCREMENT=5 DEFAULT CHARSET=utf8 COLLATE=utf8_unicode_ci", "0", "DATABASE()")
            ' The primary key is Annee alone, so there can be only one row per year across all
            ' FKGLGestion values. A second insert for the same year fails even when FKGLGestion
            ' differs.
            G_DBConnection.CreateTableWhitSql("GLInfoImpot", "CREATE TABLE `GLInfoImpot` (
  `Annee` smallint(4) NOT NULL,
  `AEMax` decimal(12,2) DEFAULT NULL,
  `RQAPMax` decimal(12,2) DEFAULT NULL,
  `RRQMax` decimal(12,2) DEFAULT NULL,
  `ImpotFedMin` decimal(12,2) DEFAULT NULL,
  `ImpotProvMin` decimal(12,2) DEFAULT NULL,
  `FKGLGestion` int(11) DEFAULT NULL,
  `FKEmployerCreer` int(11) DEFAULT NULL,
  `FKEmployerModif` int(11) DEFAULT NULL,
  PRIMARY KEY (`Annee`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8 COLLATE=utf8_unicode_ci", "0", "DATABASE()")
            ' Numero and InHouse are NOT NULL with no default, so every invoice insert is expected
            ' to set them. FKInvoiceType holds the keys seeded into GLInvoiceType just below.
            G_DBConnection.CreateTableWhitSql("GLInvoice", "CREATE TABLE `GLInvoice` (
  `PKGLInvoice` int(11) NOT NULL AUTO_INCREMENT,
  `FKGLGestion` int(11) DEFAULT NULL,
  `FKGLEmployerVendeur` int(11) DEFAULT NULL,
  `FKInvoiceType` int(11) DEFAULT NULL,
  `Numero` varchar(50) COLLATE utf8_unicode_ci NOT NULL,
  `InHouse` tinyint(4) NOT NULL,
  `Rue` varchar(100) COLLATE utf8_unicode_ci DEFAULT NULL,
  `App` varchar(10) COLLATE utf8_unicode_ci DEFAULT NULL,
  `Ville` varchar(100) COLLATE utf8_unicode_ci DEFAULT NULL,
  `Province` varchar(100) COLLATE utf8_unicode_ci DEFAULT NULL,
  `CodePostal` varchar(20) COLLATE utf8_unicode_ci DEFAULT NULL,
  `Message` varchar(300) COLLATE utf8_unicode_ci DEFAULT NULL,
  PRIMARY KEY (`PKGLInvoice`)
) ENGINE=InnoDB AUTO_INCREMENT=125 DEFAULT CHARSET=utf8 COLLATE=utf8_unicode_ci", "0", "DATABASE()")
            ' Created with AUTO_INCREMENT=3, so the next key after the two seeded rows is 3.
            G_DBConnection.CreateTableWhitSql("GLInvoiceType", "CREATE TABLE `GLInvoiceType` (
  `PKGLInvoiceType` int(11) NOT NULL AUTO_INCREMENT,
  `DescFR` varchar(50) COLLATE utf8_unicode_ci DEFAULT NULL,
  `DescEN` varchar(50) COLLATE utf8_unicode_ci DEFAULT NULL,
  PRIMARY KEY (`PKGLInvoiceType`)
) ENGINE=InnoDB AUTO_INCREMENT=3 DEFAULT CHARSET=utf8 COLLATE=utf8_unicode_ci", "0", "DATABASE()")
            ' A two-statement batch with explicit keys: 1 is Client/Customer and 2 is
            ' Fournisseur/Supplier.
            G_DBConnection.ExecuteNonQueryDistant("insert into `GLInvoiceType` (`PKGLInvoiceType`, `DescFR`, `DescEN`) values('1','Client','Customer');
insert into `GLInvoiceType` (`PKGLInvoiceType`, `DescFR`, `DescEN`) values('2','Fournisseur','Supplier');")


            ' The composite key `test` on (FKCodeSource, FKCodeDestination, DatePeriode) supports
            ' queries that filter on the source code first and then narrow by destination and
            ' period. DateOperation and DatePeriode default to 1901-01-01 00:00:00 rather than
            ' NULL, while DateEffective has no default and must be supplied. FKGLPaiementMethod
            ' defaults to 1, which is the Chèque row seeded into GLPaiementMethod.
            G_DBConnection.CreateTableWhitSql("GLOperation", "CREATE TABLE `GLOperation` (
  `PKGLOperation` int(11) NOT NULL AUTO_INCREMENT,
  `FKGLTransaction` int(11) NOT NULL DEFAULT '0',
  `FKCodeSource` int(11) DEFAULT '0',
  `FKCodeDestination` int(11) DEFAULT '0',
  `FKEmployerFait` int(11) NOT NULL,
  `HisContreEcriture` tinyint(1) DEFAULT '0',
  `FKPourEntity` int(11) NOT NULL COMMENT 'Lier à la vue GLEntitites',
  `FKPourEntityType` enum('Fournisseur','Employer','Client') COLLATE utf8_unicode_ci DEFAULT NULL,
  `PourEntityName` varchar(150) COLLATE utf8_unicode_ci DEFAULT NULL,
  `FKGLPaiementMethod` int(11) DEFAULT '1',
  `Amount` decimal(12,2) DEFAULT '0.00',
  `Tps` tinyint(1) NOT NULL DEFAULT '0',
  `Tvq` tinyint(1) NOT NULL DEFAULT '0',
  `TauxTaxeUsed` decimal(7,5) DEFAULT '0.00000',
  `Description` text COLLATE utf8_unicode_ci,
  `DateOperation` datetime NOT NULL DEFAULT '1901-01-01 00:00:00',
  `DateEffective` datetime NOT NULL,
  `DatePeriode` datetime NOT NULL DEFAULT '1901-01-01 00:00:00',
  `NoReference` varchar(45) COLLATE utf8_unicode_ci DEFAULT NULL,
  `NoCheque` int(11) DEFAULT NULL,
  `RenverseBy` int(11) DEFAULT NULL,
  `FKLstCommissionPaye` int(11) NOT NULL DEFAULT '1' COMMENT 'Était de la concilliation',
  `FKGLInvoicePay` int(11) DEFAULT NULL COMMENT 'Invoice qui est payé par l''opération',
  PRIMARY KEY (`PKGLOperation`),
  KEY `fk_GrandLivreOperation_Code1_idx` (`FKCodeDestination`),
  KEY `fk_GrandLivreOperation_Employers1_idx` (`FKEmployerFait`),
  KEY `fk_GLOperation_GLCode1_idx` (`FKCodeSource`),
  KEY `test` (`FKCodeSource`,`FKCodeDestination`,`DatePeriode`)
) ENGINE=InnoDB AUTO_INCREMENT=1635 DEFAULT CHARSET=utf8 COLLATE=utf8_unicode_ci", "0", "DATABASE()")
            ' FactureClient and FactureFournisseur are flags that default to 0. The seed below
            ' sets them per method.
            G_DBConnection.CreateTableWhitSql("GLPaiementMethod", "CREATE TABLE `GLPaiementMethod` (
  `PKGLPaiementMethod` int(11) NOT NULL AUTO_INCREMENT,
  `NameFR` varchar(50) COLLATE utf8_unicode_ci DEFAULT NULL,
  `NameEN` varchar(50) COLLATE utf8_unicode_ci DEFAULT NULL,
  `FactureClient` tinyint(1) DEFAULT '0',
  `FactureFournisseur` tinyint(1) DEFAULT '0',
  PRIMARY KEY (`PKGLPaiementMethod`)
) ENGINE=InnoDB AUTO_INCREMENT=6 DEFAULT CHARSET=utf8 COLLATE=utf8_unicode_ci", "0", "DATABASE()")
            ' Five explicit rows with keys 1 to 5, followed by the table's AUTO_INCREMENT of 6.
            ' Every method has FactureFournisseur set to 1. Only key 5 (Plus tard/Later) has
            ' FactureClient set to 0, so filtering on FactureClient returns four methods and
            ' filtering on FactureFournisseur returns all five.
            G_DBConnection.ExecuteNonQueryDistant("insert into `GLPaiementMethod` (`PKGLPaiementMethod`, `NameFR`, `NameEN`, `FactureClient`, `FactureFournisseur`) values('1','Chèque','Check','1','1');
insert into `GLPaiementMethod` (`PKGLPaiementMethod`, `NameFR`, `NameEN`, `FactureClient`, `FactureFournisseur`) values('2','Carte de credit','Credit card','1','1');
insert into `GLPaiementMethod` (`PKGLPaiementMethod`, `NameFR`, `NameEN`, `FactureClient`, `FactureFournisseur`) values('3','Virement bancaire','Bank transfert','1','1');
insert into `GLPaiementMethod` (`PKGLPaiementMethod`, `NameFR`, `NameEN`, `FactureClient`, `FactureFournisseur`) values('4','Comptant','Cash','1','1');
insert into `GLPaiementMethod` (`PKGLPaiementMethod`, `NameFR`, `NameEN`, `FactureClient`, `FactureFournisseur`) values('5','Plus tard','Later','0','1');")

            ' FKGLTransactionAncestor and FKGLTransactionType are NOT NULL with no default, so
            ' each insert needs both. Quantite, Prix, Montant, TPS and TVQ default to 0 and
            ' Taxable defaults to 1, so a bare row counts as a taxable zero-amount transaction.
            G_DBConnection.CreateTableWhitSql("GLTransaction", "CREATE TABLE `GLTransaction` (
  `PKGLTransaction` int(11) NOT NULL AUTO_INCREMENT,
  `Source` varchar(50) COLLATE utf8_unicode_ci DEFAULT NULL,
  `Remarque` varchar(200) COLLATE utf8_unicode_ci DEFAULT NULL,
  `FKGLGestion` int(11) DEFAULT NULL,
  `FKGLInvoice` int(11) DEFAULT NULL,
  `FKGLTransactionRenverseBy` int(11) DEFAULT NULL,
  `FKGLTransactionAncestor` int(11) NOT NULL,
  `FKGLTransactionType` int(11) NOT NULL,
  `DatePeriodePaye` date DEFAULT NULL,
  `Quantite` int(11) DEFAULT '0' COMMENT 'nombre d''unite',
  `Prix` decimal(12,2) DEFAULT '0.00' COMMENT 'Prix a l''unite',
  `Montant` decimal(12,2) DEFAULT '0.00' COMMENT 'Montant total',
  `TPS` decimal(12,2) DEFAULT '0.00' COMMENT 'TPS',
  `TVQ` decimal(12,2) DEFAULT '0.00' COMMENT 'TVQ',
  `Taxable` tinyint(1) DEFAULT '1' COMMENT 'Si la transaction est taxable',
  PRIMARY KEY (`PKGLTransaction`)
) ENGINE=InnoDB AUTO_INCREMENT=544 DEFAULT CHARSET=utf8 COLLATE=utf8_unicode_ci", "0", "DATABASE()")
            ' Each deposit row links a transaction to the account code used for the deposit. The
            ' non-unique key on FKGLTransaction makes lookups by transaction fast and allows
            ' several deposit rows per transaction.
            G_DBConnection.CreateTableWhitSql("GLTransactionDepot", "CREATE TABLE `GLTransactionDepot` (
  `PKGLTransactionDepot` int(11) NOT NULL AUTO_INCREMENT,
  `FKGLTransaction` int(11) NOT NULL,
  `FKGLCode` int(11) NOT NULL COMMENT 'Code du compte du depot',
  `FKGLTransactionDuDepot` int(11) DEFAULT NULL COMMENT 'Transaction qui contient le depot',
  PRIMARY KEY (`PKGLTransactionDepot`),
  KEY `FKGLTransaction` (`FKGLTransaction`)
) ENGINE=InnoDB AUTO_INCREMENT=31 DEFAULT CHARSET=utf8 COLLATE=utf8_unicode_ci", "0", "DATABASE()")

            ' Created with AUTO_INCREMENT=7, one past the six rows seeded below, whose keys are
            ' given explicitly.
            G_DBConnection.CreateTableWhitSql("GLTransactionType", "CREATE TABLE `GLTransactionType` (
  `PKGLTransactionType` int(11) NOT NULL AUTO_INCREMENT,
  `NameFR` varchar(80) COLLATE utf8_unicode_ci DEFAULT NULL,
  `NameEN` varchar(80) COLLATE utf8_unicode_ci DEFAULT NULL,
  PRIMARY KEY (`PKGLTransactionType`)
) ENGINE=InnoDB AUTO_INCREMENT=7 DEFAULT CHARSET=utf8 COLLATE=utf8_unicode_ci", "0", "DATABASE()")
            ' A six-statement batch with keys 1 to 6, from Paiement up to Dépôt/Deposit. These
            ' keys are the values GLTransaction.FKGLTransactionType holds, so renumbering them
            ' here changes the meaning of every stored transaction type.
            G_DBConnection.ExecuteNonQueryDistant("insert into `GLTransactionType` (`PKGLTransactionType`, `NameFR`, `NameEN`) values('1','Paiement','Paiement');
insert into `GLTransactionType` (`PKGLTransactionType`, `NameFR`, `NameEN`) values('2','Écriture de journal','Journal entry');
insert into `GLTransactionType` (`PKGLTransactionType`, `NameFR`, `NameEN`) values('3','Paye','Pay');
insert into `GLTransactionType` (`PKGLTransactionType`, `NameFR`, `NameEN`) values('4','Encaissement','Cashing');
insert into `GLTransactionType` (`PKGLTransactionType`, `NameFR`, `NameEN`) values('5','Facture','Invoice');
insert into `GLTransactionType` (`PKGLTransactionType`, `NameFR`, `NameEN`) values('6','Dépôt','Deposit');")

            ' Installed last, because CREATE TRIGGER requires GLGestion to exist and each firing
            ' inserts into GLCode. It is sent through ExecuteNonQueryDistantWithVariable with True
            ' rather than through the batch call used for the seeds, since the body contains its
            ' own semicolons between BEGIN and END. For every new GLGestion row it inserts five
            ' top-level codes, 1000 to 5000, tied to new.PKGLGestion, each with DeepLevel 1 and
            ' FKTypeCode 1 (group header). IsDebit is 1 for 1000 and 5000 and 0 for 2000, 3000 and
            ' 4000.
            G_DBConnection.ExecuteNonQueryDistantWithVariable("CREATE TRIGGER `GLGestion_AfterInsert` AFTER INSERT ON `GLGestion` 
    FOR EACH ROW BEGIN 
       INSERT INTO `GLCode` (`FKGLGestion`, `Code`, `Name`, `Note`, `IsDebit`, `IsBankAccount`, `FKCode`, `SousTotalDe`, `SousTotalA`, `DeepLevel`, `DeepPrequel`, `IncludeInSousTotal`, `FKTypeCode`, `Active`) VALUES(new.PKGLGestion,'1000','ACTIF','','1','0','0','0','0','1',' ','0','1','1');
       INSERT INTO `GLCode` (`FKGLGestion`, `Code`, `Name`, `Note`, `IsDebit`, `IsBankAccount`, `FKCode`, `SousTotalDe`, `SousTotalA`, `DeepLevel`, `DeepPrequel`, `IncludeInSousTotal`, `FKTypeCode`, `Active`) VALUES(new.PKGLGestion,'2000','PASSIF','','0','0','0','0','0','1','','0','1','1');
       INSERT INTO `GLCode` (`FKGLGestion`, `Code`, `Name`, `Note`, `IsDebit`, `IsBankAccount`, `FKCode`, `SousTotalDe`, `SousTotalA`, `DeepLevel`, `DeepPrequel`, `IncludeInSousTotal`, `FKTypeCode`, `Active`) VALUES(new.PKGLGestion,'3000','AVOIR DES PROPRIÉTAIRES','','0','0','0','0','0','1','','0','1','1');
       INSERT INTO `GLCode` (`FKGLGestion`, `Code`, `Name`, `Note`, `IsDebit`, `IsBankAccount`, `FKCode`, `SousTotalDe`, `SousTotalA`, `DeepLevel`, `DeepPrequel`, `IncludeInSousTotal`, `FKTypeCode`, `Active`) VALUES(new.PKGLGestion,'4000','PRODUIT (ou Revenus)','','0','0','0','0','0','1','','0','1','1');
       INSERT INTO `GLCode` (`FKGLGestion`, `Code`, `Name`, `Note`, `IsDebit`, `IsBankAccount`, `FKCode`, `SousTotalDe`, `SousTotalA`, `DeepLevel`, `DeepPrequel`, `IncludeInSousTotal`, `FKTypeCode`, `Active`) VALUES(new.PKGLGestion,'5000','CHARGE (ou Dépenses)','','1','0','0','0','0','1','','0','1','1');
END;", True)
        End If

    End Sub

End Module
