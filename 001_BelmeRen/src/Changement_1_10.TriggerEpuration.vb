Partial Public Module Changement_1_10
    ''' <summary>
    ''' For each table, UpdateDate becomes a TIMESTAMP that defaults to and refreshes with the
    ''' current time. In the same string, rows still holding the zero date are set to now; all other
    ''' rows keep their value. Old triggers are collected as the tables are converted and dropped
    ''' together at the end. Three trigger sets are rebuilt in place on the way: Commissions insert
    ''' and update, DroitProducteurs update, and FilesSansPapier insert.
    ''' </summary>
    Public Sub TriggerEpuration()
        ' Names of triggers to drop once every column is converted. They are matched exactly as
        ' written. Order inside the list does not matter, because each name is dropped by its own
        ' statement.
        Dim lstTriggerName As New List(Of String)
        '*************************************************************
        ' Gestion du delete et update
        mEvroren.G_DBConnection.AlterColumnToTable(
           "_Deleted",
           "UpdateDate",
           "TIMESTAMP",
           "ALTER TABLE `_Deleted` CHANGE `UpdateDate` `UpdateDate` TIMESTAMP DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP; UPDATE `_Deleted` SET UpdateDate = NOW() WHERE UpdateDate = '0000-00-00';",
           False
        )
        ' Collecting here instead of dropping means each table's current triggers still fire
        ' during the backfill UPDATE that was just run on it.
        lstTriggerName.Add("_Deleted_BeforeUpdate")
        ' All three _Deleted triggers are queued rather than dropped, so they stay attached to
        ' _Deleted until the final loop runs, and any write to _Deleted before then still fires
        ' them.
        lstTriggerName.Add("_Deleted_BeforeInsert")
        ' The delete trigger is queued under the Deletet spelling. Every delete trigger name in
        ' this list uses that spelling, apart from the one extra FilesFusionner_BeforeDelete
        ' entry. A delete trigger named any other way is left in place.
        lstTriggerName.Add("_Deleted_BeforeDeletet")

        ' Unlike the other tables, this column is declared NULL and carries a column comment.
        ' CHANGE restates the whole definition, so both must stay in this string. Rows holding
        ' NULL are not matched by the '0000-00-00' backfill and keep NULL.
        mEvroren.G_DBConnection.AlterColumnToTable(
           "AutoAntivol",
           "UpdateDate",
           "TIMESTAMP",
           "ALTER TABLE `AutoAntivol` CHANGE `UpdateDate` `UpdateDate` TIMESTAMP DEFAULT CURRENT_TIMESTAMP NULL ON UPDATE CURRENT_TIMESTAMP COMMENT 'Date du dernier update'; UPDATE `AutoAntivol` SET UpdateDate = NOW() WHERE UpdateDate = '0000-00-00';",
           False
        )

        ' Queuing the AutoAntivol triggers changes no data. Rows the backfill left NULL stay NULL
        ' after these triggers are dropped, since DROP TRIGGER alters only the schema.
        lstTriggerName.Add("AutoAntivol_BeforeUpdate")
        lstTriggerName.Add("AutoAntivol_BeforeInsert")
        lstTriggerName.Add("AutoAntivol_BeforeDeletet")

        ' From here on, every conversion string uses the same CHANGE clause as _Deleted, without
        ' the NULL keyword or a column comment. Only the table name differs from one call to the
        ' next.
        mEvroren.G_DBConnection.AlterColumnToTable(
            "AutoAvenants",
            "UpdateDate",
            "TIMESTAMP",
            "ALTER TABLE `AutoAvenants` CHANGE `UpdateDate` `UpdateDate` TIMESTAMP DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP; UPDATE `AutoAvenants` SET UpdateDate = NOW() WHERE UpdateDate = '0000-00-00';",
            False
         )

        lstTriggerName.Add("AutoAvenants_BeforeDeletet")
        lstTriggerName.Add("AutoAvenants_BeforeInsert")
        lstTriggerName.Add("AutoAvenants_BeforeUpdate")

        ' Once UpdateDate is a TIMESTAMP, MySQL stores it as UTC and converts it through the
        ' session time zone on write and on read. Connections set to different time zones
        ' therefore see different clock values for the same stored instant.
        mEvroren.G_DBConnection.AlterColumnToTable(
           "AutoConducteurCondamnation",
           "UpdateDate",
           "TIMESTAMP",
           "ALTER TABLE `AutoConducteurCondamnation` CHANGE `UpdateDate` `UpdateDate` TIMESTAMP DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP; UPDATE `AutoConducteurCondamnation` SET UpdateDate = NOW() WHERE UpdateDate = '0000-00-00';",
           False
        )
        lstTriggerName.Add("AutoConducteurCondamnation_BeforeDeletet")
        lstTriggerName.Add("AutoConducteurCondamnation_BeforeInsert")
        lstTriggerName.Add("AutoConducteurCondamnation_BeforeUpdate")

        ' NOW() is fixed when a statement starts. Every zero-date row caught by one backfill
        ' UPDATE gets the same value, even if the UPDATE runs for several seconds. Each table's
        ' backfill gets the moment its own UPDATE began.
        mEvroren.G_DBConnection.AlterColumnToTable(
           "AutoConducteurs",
           "UpdateDate",
           "TIMESTAMP",
           "ALTER TABLE `AutoConducteurs` CHANGE `UpdateDate` `UpdateDate` TIMESTAMP DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP; UPDATE `AutoConducteurs` SET UpdateDate = NOW() WHERE UpdateDate = '0000-00-00';",
           False
        )
        lstTriggerName.Add("AutoConducteurs_BeforeDeletet")
        lstTriggerName.Add("AutoConducteurs_BeforeInsert")
        lstTriggerName.Add("AutoConducteurs_BeforeUpdate")

        ' ON UPDATE CURRENT_TIMESTAMP refreshes UpdateDate only when an UPDATE really changes some
        ' column of the row. An UPDATE that writes back the values already stored leaves
        ' UpdateDate as it was.
        mEvroren.G_DBConnection.AlterColumnToTable(
           "AutoCreanciers",
           "UpdateDate",
           "TIMESTAMP",
           "ALTER TABLE `AutoCreanciers` CHANGE `UpdateDate` `UpdateDate` TIMESTAMP DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP; UPDATE `AutoCreanciers` SET UpdateDate = NOW() WHERE UpdateDate = '0000-00-00';",
           False
        )
        lstTriggerName.Add("AutoCreanciers_BeforeDeletet")
        lstTriggerName.Add("AutoCreanciers_BeforeUpdate")
        lstTriggerName.Add("AutoCreanciers_BeforeInsert")

        ' CHANGE takes the old column name and then the new one. Both are UpdateDate here, so the
        ' column keeps its name and only its definition is replaced.
        mEvroren.G_DBConnection.AlterColumnToTable(
          "AutoProp",
          "UpdateDate",
          "TIMESTAMP",
          "ALTER TABLE `AutoProp` CHANGE `UpdateDate` `UpdateDate` TIMESTAMP DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP; UPDATE `AutoProp` SET UpdateDate = NOW() WHERE UpdateDate = '0000-00-00';",
          False
        )
        lstTriggerName.Add("AutoProp_BeforeDeletet")
        lstTriggerName.Add("AutoProp_BeforeInsert")
        lstTriggerName.Add("AutoProp_BeforeUpdate")

        ' The table name appears three times: as the first argument, and in both statements of the
        ' string. The third argument repeats the type that the string sets. None of these is
        ' derived from another, so renaming or retyping means editing every copy.
        mEvroren.G_DBConnection.AlterColumnToTable(
          "AutoRabMaj",
          "UpdateDate",
          "TIMESTAMP",
          "ALTER TABLE `AutoRabMaj` CHANGE `UpdateDate` `UpdateDate` TIMESTAMP DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP; UPDATE `AutoRabMaj` SET UpdateDate = NOW() WHERE UpdateDate = '0000-00-00';",
          False
        )
        lstTriggerName.Add("AutoRabMaj_BeforeDeletet")
        lstTriggerName.Add("AutoRabMaj_BeforeInsert")
        lstTriggerName.Add("AutoRabMaj_BeforeUpdate")

        ' MySQL commits implicitly around ALTER TABLE, so each conversion is permanent as soon as
        ' it runs. Should the method stop partway, the tables already converted keep their new
        ' definition while every queued trigger remains, because drops happen only at the end.
        mEvroren.G_DBConnection.AlterColumnToTable(
        "AutoVehicules",
        "UpdateDate",
        "TIMESTAMP",
        "ALTER TABLE `AutoVehicules` CHANGE `UpdateDate` `UpdateDate` TIMESTAMP DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP; UPDATE `AutoVehicules` SET UpdateDate = NOW() WHERE UpdateDate = '0000-00-00';",
        False
      )
        lstTriggerName.Add("AutoVehicules_BeforeDeletet")
        lstTriggerName.Add("AutoVehicules_BeforeInsert")
        lstTriggerName.Add("AutoVehicules_BeforeUpdate")

        ' Applying this string to a table that is already converted restates the same definition.
        ' The backfill then matches no row unless a zero date has been written since the earlier
        ' run.
        mEvroren.G_DBConnection.AlterColumnToTable(
          "Cabinets",
          "UpdateDate",
          "TIMESTAMP",
          "ALTER TABLE `Cabinets` CHANGE `UpdateDate` `UpdateDate` TIMESTAMP DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP; UPDATE `Cabinets` SET UpdateDate = NOW() WHERE UpdateDate = '0000-00-00';",
          False
        )
        lstTriggerName.Add("Cabinets_BeforeDeletet")
        lstTriggerName.Add("Cabinets_BeforeInsert")
        lstTriggerName.Add("Cabinets_BeforeUpdate")

        ' An UPDATE that sets UpdateDate explicitly stores the given value rather than the current
        ' time; this is how the backfill writes NOW() into the zero-date rows. The automatic
        ' refresh applies only when UpdateDate is left out of the SET list.
        mEvroren.G_DBConnection.AlterColumnToTable(
          "CarteRose",
          "UpdateDate",
          "TIMESTAMP",
          "ALTER TABLE `CarteRose` CHANGE `UpdateDate` `UpdateDate` TIMESTAMP DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP; UPDATE `CarteRose` SET UpdateDate = NOW() WHERE UpdateDate = '0000-00-00';",
          False
        )
        ' Only the insert and update triggers of CarteRose are listed; any delete trigger on it
        ' stays.
        lstTriggerName.Add("CarteRose_BeforeInsert")
        lstTriggerName.Add("CarteRose_BeforeUpdate")

        ' After conversion, an INSERT that leaves out UpdateDate gets the insert time from DEFAULT
        ' CURRENT_TIMESTAMP, while an INSERT that supplies a value keeps that value.
        mEvroren.G_DBConnection.AlterColumnToTable(
          "Categories",
          "UpdateDate",
          "TIMESTAMP",
          "ALTER TABLE `Categories` CHANGE `UpdateDate` `UpdateDate` TIMESTAMP DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP; UPDATE `Categories` SET UpdateDate = NOW() WHERE UpdateDate = '0000-00-00';",
          False
        )
        lstTriggerName.Add("Categories_BeforeDeletet")
        lstTriggerName.Add("Categories_BeforeInsert")
        lstTriggerName.Add("Categories_BeforeUpdate")

        ' The backfill writes NOW() rather than a date taken from the row. Converted rows that
        ' held the zero date therefore look as if they changed at conversion time, and sorting by
        ' UpdateDate puts them after rows with real earlier dates.
        mEvroren.G_DBConnection.AlterColumnToTable(
         "CieDetails",
         "UpdateDate",
         "TIMESTAMP",
         "ALTER TABLE `CieDetails` CHANGE `UpdateDate` `UpdateDate` TIMESTAMP DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP; UPDATE `CieDetails` SET UpdateDate = NOW() WHERE UpdateDate = '0000-00-00';",
         False
       )
        lstTriggerName.Add("CieDetails_BeforeDeletet")
        lstTriggerName.Add("CieDetails_BeforeInsert")
        lstTriggerName.Add("CieDetails_BeforeUpdate")

        mEvroren.G_DBConnection.AlterColumnToTable(
         "CieDetailsTauxCommissions",
         "UpdateDate",
         "TIMESTAMP",
         "ALTER TABLE `CieDetailsTauxCommissions` CHANGE `UpdateDate` `UpdateDate` TIMESTAMP DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP; UPDATE `CieDetailsTauxCommissions` SET UpdateDate = NOW() WHERE UpdateDate = '0000-00-00';",
         False
        )
        lstTriggerName.Add("CieDetailsTauxCommissions_BeforeDeletet")
        lstTriggerName.Add("CieDetailsTauxCommissions_BeforeInsert")
        lstTriggerName.Add("CieDetailsTauxCommissions_BeforeUpdate")

        mEvroren.G_DBConnection.AlterColumnToTable(
         "Cies",
         "UpdateDate",
         "TIMESTAMP",
         "ALTER TABLE `Cies` CHANGE `UpdateDate` `UpdateDate` TIMESTAMP DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP; UPDATE `Cies` SET UpdateDate = NOW() WHERE UpdateDate = '0000-00-00';",
         False
       )
        lstTriggerName.Add("Cies_BeforeDeletet")
        lstTriggerName.Add("Cies_BeforeInsert")
        lstTriggerName.Add("Cies_BeforeUpdate")

        ' The CHANGE clause needs an existing UpdateDate column on the table. The string renames
        ' and redefines that column but never adds it.
        mEvroren.G_DBConnection.AlterColumnToTable(
         "Classes",
         "UpdateDate",
         "TIMESTAMP",
         "ALTER TABLE `Classes` CHANGE `UpdateDate` `UpdateDate` TIMESTAMP DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP; UPDATE `Classes` SET UpdateDate = NOW() WHERE UpdateDate = '0000-00-00';",
         False
       )
        lstTriggerName.Add("Classes_BeforeUpdate")
        lstTriggerName.Add("Classes_BeforeInsert")
        lstTriggerName.Add("Classes_BeforeDeletet")

        mEvroren.G_DBConnection.AlterColumnToTable(
         "Clients",
         "UpdateDate",
         "TIMESTAMP",
         "ALTER TABLE `Clients` CHANGE `UpdateDate` `UpdateDate` TIMESTAMP DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP; UPDATE `Clients` SET UpdateDate = NOW() WHERE UpdateDate = '0000-00-00';",
         False
       )
        lstTriggerName.Add("Clients_BeforeUpdate")
        lstTriggerName.Add("Clients_BeforeInsert")
        lstTriggerName.Add("Clients_BeforeDeletet")

        ' The column is converted before the Commissions triggers are rebuilt, and the rebuilt
        ' triggers copy new.UpdateDate into CommissionsHistory.Cree. Example: a row for one
        ' FKCabinet, FKSuccursale, FKModule and FKEmployer is inserted, which opens a history
        ' entry with Cree taken from new.UpdateDate and Expire '3000-1-1'. A later update at time
        ' T sets Expire to T on that entry and opens a new one. The history then holds one closed
        ' span ending at T and one open entry.
        mEvroren.G_DBConnection.AlterColumnToTable(
         "Commissions",
         "UpdateDate",
         "TIMESTAMP",
         "ALTER TABLE `Commissions` CHANGE `UpdateDate` `UpdateDate` TIMESTAMP DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP; UPDATE `Commissions` SET UpdateDate = NOW() WHERE UpdateDate = '0000-00-00';",
         False
       )
        ' Only the delete trigger of Commissions goes into the drop list, because its insert and
        ' update triggers are dropped and recreated just below. Listing them here would make the
        ' final loop remove the new versions, since that loop runs after they are created. The
        ' column change above runs before the recreation, so its backfill UPDATE fires whatever
        ' update trigger Commissions has at that moment, not the new one.
        lstTriggerName.Add("Commissions_BeforeDeletet")
        'Changement du trigger commission 
        mEvroren.G_DBConnection.ExecuteNonQueryDistant("DROP TRIGGER Commissions_BeforeInsert;DROP TRIGGER Commissions_BeforeUpdate;")

        ' For an update, the open history row with the same FKCabinet, FKSuccursale, FKModule and
        ' FKEmployer gets Expire = @DateUpdate. Then a new open row is inserted with Cree =
        ' new.UpdateDate. '3000-1-1' marks an open row and must match what the insert trigger
        ' writes. Only rows created strictly before @DateUpdate are closed. This trigger sets
        ' @DateUpdate to NOW() itself before closing, so it does not depend on what the session
        ' last set.
        mEvroren.G_DBConnection.ExecuteNonQueryDistantWithVariable("CREATE TRIGGER `Commissions_BeforeUpdate` BEFORE UPDATE ON `Commissions` 
   FOR EACH ROW BEGIN
	    SET @DateUpdate = NOW();
	    UPDATE CommissionsHistory C SET Expire = @DateUpdate WHERE C.FKCabinet = new.FKCabinet AND C.FKSuccursale = new.FKSuccursale AND C.FKModule = new.FKModule AND C.FKEmployer = new.FKEmployer AND C.Expire = '3000-1-1' AND C.Cree < @DateUpdate;
	    INSERT INTO CommissionsHistory (FKCabinet,FKSuccursale,FKModule,FKEmployer,FKType,Taux,TypeUser,Cree,Expire,Actif,TauxHon) VALUES (new.FKCabinet, new.FKSuccursale, new.FKModule, new.FKEmployer, new.FKType, new.Taux, new.TypeUser, new.UpdateDate,'3000-1-1', new.Actif, new.TauxHon);
   END;", True)
        ' A new row opens a history entry with Cree = new.UpdateDate and the same '3000-1-1' open
        ' marker. This trigger closes no existing entry; closing is done only by the update
        ' trigger above.
        mEvroren.G_DBConnection.ExecuteNonQueryDistantWithVariable("CREATE TRIGGER `Commissions_BeforeInsert` BEFORE INSERT ON `Commissions` 
	FOR EACH ROW BEGIN
		INSERT INTO CommissionsHistory (FKCabinet,FKSuccursale,FKModule,FKEmployer,FKType,Taux,TypeUser,Cree,Expire,Actif, TauxHon) VALUES (new.FKCabinet, new.FKSuccursale, new.FKModule, new.FKEmployer, new.FKType, new.Taux, new.TypeUser, new.UpdateDate,'3000-1-1', new.Actif, new.TauxHon);
    END;", True)

        ' From here until the final loop, Commissions carries its rebuilt insert and update
        ' triggers plus its old delete trigger, which is still queued. The update trigger closes
        ' only entries whose Cree is strictly before its NOW(), so an entry whose Cree is not
        ' earlier stays open beside the new one. Both rebuilt triggers write the same eleven
        ' CommissionsHistory columns in the same order, so a change to the history columns has to
        ' be made in both.
        mEvroren.G_DBConnection.AlterColumnToTable(
       "ConfigColors",
       "UpdateDate",
       "TIMESTAMP",
       "ALTER TABLE `ConfigColors` CHANGE `UpdateDate` `UpdateDate` TIMESTAMP DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP; UPDATE `ConfigColors` SET UpdateDate = NOW() WHERE UpdateDate = '0000-00-00';",
       False
        )
        lstTriggerName.Add("ConfigColors_BeforeDeletet")
        lstTriggerName.Add("ConfigColors_BeforeInsert")
        lstTriggerName.Add("ConfigColors_BeforeUpdate")

        mEvroren.G_DBConnection.AlterColumnToTable(
         "DroitAdministrateurs",
         "UpdateDate",
         "TIMESTAMP",
         "ALTER TABLE `DroitAdministrateurs` CHANGE `UpdateDate` `UpdateDate` TIMESTAMP DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP; UPDATE `DroitAdministrateurs` SET UpdateDate = NOW() WHERE UpdateDate = '0000-00-00';",
         False
        )
        lstTriggerName.Add("DroitAdministrateurs_BeforeDeletet")
        lstTriggerName.Add("DroitAdministrateurs_BeforeInsert")
        lstTriggerName.Add("DroitAdministrateurs_BeforeUpdate")

        mEvroren.G_DBConnection.AlterColumnToTable(
         "DroitProducteurs",
         "UpdateDate",
         "TIMESTAMP",
         "ALTER TABLE `DroitProducteurs` CHANGE `UpdateDate` `UpdateDate` TIMESTAMP DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP; UPDATE `DroitProducteurs` SET UpdateDate = NOW() WHERE UpdateDate = '0000-00-00';",
         False
        )
        ' As with Commissions, the update trigger is rebuilt below and must stay out of the list,
        ' or the final loop would remove the rebuilt one.
        lstTriggerName.Add("DroitProducteurs_BeforeDeletet")
        ' DroitProducteurs_BeforeInsert is queued and not rebuilt. After the final loop, the
        ' rebuilt update trigger is the only one of the three DroitProducteurs names handled here
        ' that remains.
        lstTriggerName.Add("DroitProducteurs_BeforeInsert")
        ' This DROP has no IF EXISTS, so it expects DroitProducteurs_BeforeUpdate to be present.
        ' The rebuilt body sets the session variables @DateUpdate and @TypeProdOri on every
        ' update, and sets @FKEmployer and @FKModule when the type changes; they stay set in the
        ' connection afterwards. @DateUpdate is also written by Commissions_BeforeUpdate and
        ' FilesSansPapier_BeforeInsert, and each of them sets it before reading it.
        mEvroren.G_DBConnection.ExecuteNonQueryDistant("DROP TRIGGER DroitProducteurs_BeforeUpdate;")
        ' The trigger acts only when FKTypeProduction changes; if the old or the new value is
        ' NULL, the <> test is not true and nothing is written. Example: the type goes from 1 to 2
        ' at time T. Every open CommissionPayableProducteurs row for that FKModule and
        ' FKEmployerPaye is copied with TypeProd 2, Debut T and Fin '3000-01-01', whatever its own
        ' TypeProd. Then only the open rows of type 1 get Fin T. The copy must come first, because
        ' after the UPDATE the type 1 rows are no longer open and would not be selected.
        mEvroren.G_DBConnection.ExecuteNonQueryDistantWithVariable("CREATE TRIGGER `DroitProducteurs_BeforeUpdate` BEFORE UPDATE ON `DroitProducteurs` 
FOR EACH ROW BEGIN
	SET @DateUpdate = NOW();
	SET @TypeProdOri = (SELECT FKTypeProduction FROM DroitProducteurs WHERE PKDroitProducteur = new.PKDroitProducteur);
	IF new.FKtypeProduction <> @TypeProdOri THEN
	  SET @FKEmployer = new.FKEmployer;
	  SET @FKModule = new.FKModule;	  
	  INSERT INTO CommissionPayableProducteurs (`FKCabinet`,`FKSuccursale`,`FKModule`,`FKProducteur`,`FKEmployerPaye`,`PartPaye`,`TypeUser`,`TypeProd`,`FKTypeCommission`,`FKCodeFact`,`FKCOdeEnc`,`TauxCom`,`Debut`,`Fin`)
	  (SELECT `FKCabinet`, `FKSuccursale`, `FKModule`, `FKProducteur`, `FKEmployerPaye`, `PartPaye`, `TypeUser`, new.FKtypeProduction, `FKTypeCommission`, `FKCodeFact`, `FKCOdeEnc`, `TauxCom`, @DateUpdate, `Fin` 
            FROM `CommissionPayableProducteurs` WHERE FKModule = @FKModule AND FKEmployerPaye = @FKEmployer AND `Fin` = '3000-01-01');
          UPDATE `CommissionPayableProducteurs` SET `Fin` = @DateUpdate WHERE FKModule = @FKModule AND FKEmployerPaye = @FKEmployer AND `Fin` = '3000-01-01' AND TypeProd = @TypeProdOri;
	END IF;
END;", True)

        mEvroren.G_DBConnection.AlterColumnToTable(
         "DroitRapport",
         "UpdateDate",
         "TIMESTAMP",
         "ALTER TABLE `DroitRapport` CHANGE `UpdateDate` `UpdateDate` TIMESTAMP DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP; UPDATE `DroitRapport` SET UpdateDate = NOW() WHERE UpdateDate = '0000-00-00';",
         False
        )
        lstTriggerName.Add("DroitRapport_BeforeDeletet")
        lstTriggerName.Add("DroitRapport_BeforeInsert")
        lstTriggerName.Add("DroitRapport_BeforeUpdate")

        mEvroren.G_DBConnection.AlterColumnToTable(
         "DroitUtilisateurs",
         "UpdateDate",
         "TIMESTAMP",
         "ALTER TABLE `DroitUtilisateurs` CHANGE `UpdateDate` `UpdateDate` TIMESTAMP DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP; UPDATE `DroitUtilisateurs` SET UpdateDate = NOW() WHERE UpdateDate = '0000-00-00';",
         False
        )
        ' Only insert and update are listed for DroitUtilisateurs; any delete trigger stays.
        lstTriggerName.Add("DroitUtilisateurs_BeforeInsert")
        lstTriggerName.Add("DroitUtilisateurs_BeforeUpdate")

        mEvroren.G_DBConnection.AlterColumnToTable(
         "Employers",
         "UpdateDate",
         "TIMESTAMP",
         "ALTER TABLE `Employers` CHANGE `UpdateDate` `UpdateDate` TIMESTAMP DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP; UPDATE `Employers` SET UpdateDate = NOW() WHERE UpdateDate = '0000-00-00';",
         False
        )
        ' Only delete and update are listed for Employers; any insert trigger stays.
        lstTriggerName.Add("Employers_BeforeDeletet")
        lstTriggerName.Add("Employers_BeforeUpdate")

        mEvroren.G_DBConnection.AlterColumnToTable(
         "EventPonctuel",
         "UpdateDate",
         "TIMESTAMP",
         "ALTER TABLE `EventPonctuel` CHANGE `UpdateDate` `UpdateDate` TIMESTAMP DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP; UPDATE `EventPonctuel` SET UpdateDate = NOW() WHERE UpdateDate = '0000-00-00';",
         False
        )
        lstTriggerName.Add("EventPonctuel_BeforeDeletet")
        lstTriggerName.Add("EventPonctuel_BeforeInsert")
        lstTriggerName.Add("EventPonctuel_BeforeUpdate")

        mEvroren.G_DBConnection.AlterColumnToTable(
         "EventTemporel",
         "UpdateDate",
         "TIMESTAMP",
         "ALTER TABLE `EventTemporel` CHANGE `UpdateDate` `UpdateDate` TIMESTAMP DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP; UPDATE `EventTemporel` SET UpdateDate = NOW() WHERE UpdateDate = '0000-00-00';",
         False
        )
        lstTriggerName.Add("EventTemporel_BeforeDeletet")
        lstTriggerName.Add("EventTemporel_BeforeInsert")
        lstTriggerName.Add("EventTemporel_BeforeUpdate")

        mEvroren.G_DBConnection.AlterColumnToTable(
         "FicheClient",
         "UpdateDate",
         "TIMESTAMP",
         "ALTER TABLE `FicheClient` CHANGE `UpdateDate` `UpdateDate` TIMESTAMP DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP; UPDATE `FicheClient` SET UpdateDate = NOW() WHERE UpdateDate = '0000-00-00';",
         False
        )
        lstTriggerName.Add("FicheClient_BeforeDeletet")
        lstTriggerName.Add("FicheClient_BeforeInsert")
        lstTriggerName.Add("FicheClient_BeforeUpdate")

        mEvroren.G_DBConnection.AlterColumnToTable(
         "FilesFusionner",
         "UpdateDate",
         "TIMESTAMP",
         "ALTER TABLE `FilesFusionner` CHANGE `UpdateDate` `UpdateDate` TIMESTAMP DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP; UPDATE `FilesFusionner` SET UpdateDate = NOW() WHERE UpdateDate = '0000-00-00';",
         False
        )
        ' Both BeforeDelete and BeforeDeletet are listed for this table, and each is dropped only
        ' if present. The FilesFusionnerChunk triggers are also dropped here, although that
        ' table's column is not converted in this method.
        lstTriggerName.Add("FilesFusionner_BeforeDelete")
        lstTriggerName.Add("FilesFusionner_BeforeDeletet")
        lstTriggerName.Add("FilesFusionner_BeforeInsert")
        lstTriggerName.Add("FilesFusionner_BeforeUpdate")
        lstTriggerName.Add("FilesFusionnerChunk_BeforeInsert")
        lstTriggerName.Add("FilesFusionnerChunk_BeforeDeletet")
        lstTriggerName.Add("FilesFusionnerChunk_BeforeUpdate")

        ' The conversion runs before the insert trigger is replaced. The backfill is an UPDATE, so
        ' it fires update triggers only and does not depend on that replacement.
        mEvroren.G_DBConnection.AlterColumnToTable(
         "FilesSansPapier",
         "UpdateDate",
         "TIMESTAMP",
         "ALTER TABLE `FilesSansPapier` CHANGE `UpdateDate` `UpdateDate` TIMESTAMP DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP; UPDATE `FilesSansPapier` SET UpdateDate = NOW() WHERE UpdateDate = '0000-00-00';",
         False
        )
        lstTriggerName.Add("FilesSansPapier_BeforeDeletet")
        ' FilesSansPapier_BeforeUpdate stays attached until the final loop. After that loop, the
        ' rebuilt insert trigger is the only one of these three names left. In that insert
        ' trigger, ISNULL is tested on its own because comparing NULL with = is never true, so the
        ' ELSEIF alone would keep a NULL Created. Any other Created value, a zero date included,
        ' is kept. Adding five years with DATE_ADD to a 29 February lands on 28 February.
        lstTriggerName.Add("FilesSansPapier_BeforeUpdate")
        ' The insert trigger is dropped and recreated below, so it stays out of lstTriggerName.
        ' The update and delete triggers are only dropped at the end.
        mEvroren.G_DBConnection.ExecuteNonQueryDistant("DROP TRIGGER FilesSansPapier_BeforeInsert;")

        ' Every insert overwrites OriginalSuccursale with FKSuccursale, so a value the caller
        ' supplies for it is ignored. Created is kept when given, except when it is NULL or one of
        ' the two placeholder dates tested; those become the insert time. ToBeDeleted is always
        ' the insert time plus five years and does not follow a supplied Created. A file inserted
        ' now with an old Created still gets five years from now.
        mEvroren.G_DBConnection.ExecuteNonQueryDistantWithVariable("CREATE TRIGGER `FilesSansPapier_BeforeInsert` BEFORE INSERT ON `FilesSansPapier` 
	FOR EACH ROW BEGIN 
	SET @DateUpdate = NOW(); 
	SET new.OriginalSuccursale = new.`FKSuccursale`; 
	IF(ISNULL(new.Created)) THEN
		SET new.`Created` = @DateUpdate; 
	ELSEIF (new.Created = '1900-01-01' OR new.Created = '1753-01-01') THEN
		SET new.`Created` = @DateUpdate; 
	END IF;
	SET new.`ToBeDeleted` = DATE_ADD(@DateUpdate, INTERVAL 5 YEAR); 
END;", True)

        ' Unlike FilesSansPapier, this table has all three of its triggers queued and none
        ' rebuilt.
        mEvroren.G_DBConnection.AlterColumnToTable(
         "FilesSansPapierChunk",
         "UpdateDate",
         "TIMESTAMP",
         "ALTER TABLE `FilesSansPapierChunk` CHANGE `UpdateDate` `UpdateDate` TIMESTAMP DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP; UPDATE `FilesSansPapierChunk` SET UpdateDate = NOW() WHERE UpdateDate = '0000-00-00';",
         False
        )
        lstTriggerName.Add("FilesSansPapierChunk_BeforeDeletet")
        lstTriggerName.Add("FilesSansPapierChunk_BeforeInsert")
        lstTriggerName.Add("FilesSansPapierChunk_BeforeUpdate")

        mEvroren.G_DBConnection.AlterColumnToTable(
         "FileType",
         "UpdateDate",
         "TIMESTAMP",
         "ALTER TABLE `FileType` CHANGE `UpdateDate` `UpdateDate` TIMESTAMP DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP; UPDATE `FileType` SET UpdateDate = NOW() WHERE UpdateDate = '0000-00-00';",
         False
        )
        lstTriggerName.Add("FileType_BeforeDeletet")
        lstTriggerName.Add("FileType_BeforeInsert")
        lstTriggerName.Add("FileType_BeforeUpdate")

        mEvroren.G_DBConnection.AlterColumnToTable(
         "Genres",
         "UpdateDate",
         "TIMESTAMP",
         "ALTER TABLE `Genres` CHANGE `UpdateDate` `UpdateDate` TIMESTAMP DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP; UPDATE `Genres` SET UpdateDate = NOW() WHERE UpdateDate = '0000-00-00';",
         False
        )
        ' These trigger names start with Genre_ while the table is Genres; drops match by trigger
        ' name only.
        lstTriggerName.Add("Genre_BeforeDeletet")
        lstTriggerName.Add("Genre_BeforeInsert")
        lstTriggerName.Add("Genre_BeforeUpdate")

        ' HabiAvenants only loses this trigger; its UpdateDate column is not converted here.
        lstTriggerName.Add("HabiAvenants_BeforeDeletet")

        mEvroren.G_DBConnection.AlterColumnToTable(
            "HabiBateaux",
            "UpdateDate",
            "TIMESTAMP",
            "ALTER TABLE `HabiBateaux` CHANGE `UpdateDate` `UpdateDate` TIMESTAMP DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP; UPDATE `HabiBateaux` SET UpdateDate = NOW() WHERE UpdateDate = '0000-00-00';",
            False
        )
        lstTriggerName.Add("HabiBateaux_BeforeDeletet")
        lstTriggerName.Add("HabiBateaux_BeforeInsert")
        lstTriggerName.Add("HabiBateaux_BeforeUpdate")

        mEvroren.G_DBConnection.AlterColumnToTable(
            "HabiBateauxUtilisateurs",
            "UpdateDate",
            "TIMESTAMP",
            "ALTER TABLE `HabiBateauxUtilisateurs` CHANGE `UpdateDate` `UpdateDate` TIMESTAMP DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP; UPDATE `HabiBateauxUtilisateurs` SET UpdateDate = NOW() WHERE UpdateDate = '0000-00-00';",
            False
        )
        lstTriggerName.Add("HabiBateauxUtilisateurs_BeforeDeletet")
        lstTriggerName.Add("HabiBateauxUtilisateurs_BeforeInsert")
        lstTriggerName.Add("HabiBateauxUtilisateurs_BeforeUpdate")

        mEvroren.G_DBConnection.AlterColumnToTable(
            "HabiCreanciers",
            "UpdateDate",
            "TIMESTAMP",
            "ALTER TABLE `HabiCreanciers` CHANGE `UpdateDate` `UpdateDate` TIMESTAMP DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP; UPDATE `HabiCreanciers` SET UpdateDate = NOW() WHERE UpdateDate = '0000-00-00';",
            False
        )
        lstTriggerName.Add("HabiCreanciers_BeforeDeletet")
        lstTriggerName.Add("HabiCreanciers_BeforeInsert")
        lstTriggerName.Add("HabiCreanciers_BeforeUpdate")

        mEvroren.G_DBConnection.AlterColumnToTable(
            "HabiEmplacements",
            "UpdateDate",
            "TIMESTAMP",
            "ALTER TABLE `HabiEmplacements` CHANGE `UpdateDate` `UpdateDate` TIMESTAMP DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP; UPDATE `HabiEmplacements` SET UpdateDate = NOW() WHERE UpdateDate = '0000-00-00';",
            False
        )
        lstTriggerName.Add("HabiEmplacements_BeforeDeletet")
        lstTriggerName.Add("HabiEmplacements_BeforeInsert")
        lstTriggerName.Add("HabiEmplacements_BeforeUpdate")

        mEvroren.G_DBConnection.AlterColumnToTable(
            "HabiFlottantes",
            "UpdateDate",
            "TIMESTAMP",
            "ALTER TABLE `HabiFlottantes` CHANGE `UpdateDate` `UpdateDate` TIMESTAMP DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP; UPDATE `HabiFlottantes` SET UpdateDate = NOW() WHERE UpdateDate = '0000-00-00';",
            False
        )
        lstTriggerName.Add("HabiFlottantes_BeforeDeletet")
        lstTriggerName.Add("HabiFlottantes_BeforeInsert")
        lstTriggerName.Add("HabiFlottantes_BeforeUpdate")

        mEvroren.G_DBConnection.AlterColumnToTable(
            "HabiFormulaires",
            "UpdateDate",
            "TIMESTAMP",
            "ALTER TABLE `HabiFormulaires` CHANGE `UpdateDate` `UpdateDate` TIMESTAMP DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP; UPDATE `HabiFormulaires` SET UpdateDate = NOW() WHERE UpdateDate = '0000-00-00';",
            False
        )
        ' Only insert and update are listed for HabiFormulaires; any delete trigger stays.
        lstTriggerName.Add("HabiFormulaires_BeforeInsert")
        lstTriggerName.Add("HabiFormulaires_BeforeUpdate")

        mEvroren.G_DBConnection.AlterColumnToTable(
            "HabiProp",
            "UpdateDate",
            "TIMESTAMP",
            "ALTER TABLE `HabiProp` CHANGE `UpdateDate` `UpdateDate` TIMESTAMP DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP; UPDATE `HabiProp` SET UpdateDate = NOW() WHERE UpdateDate = '0000-00-00';",
            False
        )
        ' HabiPro_BeforeInsert is dropped only if a trigger by exactly that name exists. No update
        ' trigger is listed for HabiProp.
        lstTriggerName.Add("HabiPro_BeforeInsert")
        ' The HabiProp delete trigger is queued under the full HabiProp prefix, unlike the insert
        ' name just above.
        lstTriggerName.Add("HabiProp_BeforeDeletet")

        mEvroren.G_DBConnection.AlterColumnToTable(
            "HabiRabMaj",
            "UpdateDate",
            "TIMESTAMP",
            "ALTER TABLE `HabiRabMaj` CHANGE `UpdateDate` `UpdateDate` TIMESTAMP DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP; UPDATE `HabiRabMaj` SET UpdateDate = NOW() WHERE UpdateDate = '0000-00-00';",
            False
        )
        lstTriggerName.Add("HabiRabMaj_BeforeDeletet")
        lstTriggerName.Add("HabiRabMaj_BeforeInsert")
        lstTriggerName.Add("HabiRabMaj_BeforeUpdate")

        mEvroren.G_DBConnection.AlterColumnToTable(
            "HonoraireDefaultValues",
            "UpdateDate",
            "TIMESTAMP",
            "ALTER TABLE `HonoraireDefaultValues` CHANGE `UpdateDate` `UpdateDate` TIMESTAMP DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP; UPDATE `HonoraireDefaultValues` SET UpdateDate = NOW() WHERE UpdateDate = '0000-00-00';",
            False
        )
        lstTriggerName.Add("HonoraireDefaultValues_BeforeDeletet")
        lstTriggerName.Add("HonoraireDefaultValues_BeforeInsert")
        lstTriggerName.Add("HonoraireDefaultValues_BeforeUpdate")

        mEvroren.G_DBConnection.AlterColumnToTable(
            "Honoraires",
            "UpdateDate",
            "TIMESTAMP",
            "ALTER TABLE `Honoraires` CHANGE `UpdateDate` `UpdateDate` TIMESTAMP DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP; UPDATE `Honoraires` SET UpdateDate = NOW() WHERE UpdateDate = '0000-00-00';",
            False
        )
        lstTriggerName.Add("Honoraires_BeforeDeletet")
        lstTriggerName.Add("Honoraires_BeforeInsert")
        lstTriggerName.Add("Honoraires_BeforeUpdate")

        mEvroren.G_DBConnection.AlterColumnToTable(
            "HonoraireTypes",
            "UpdateDate",
            "TIMESTAMP",
            "ALTER TABLE `HonoraireTypes` CHANGE `UpdateDate` `UpdateDate` TIMESTAMP DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP; UPDATE `HonoraireTypes` SET UpdateDate = NOW() WHERE UpdateDate = '0000-00-00';",
            False
        )
        lstTriggerName.Add("HonoraireTypes_BeforeDeletet")
        lstTriggerName.Add("HonoraireTypes_BeforeInsert")
        lstTriggerName.Add("HonoraireTypes_BeforeUpdate")

        mEvroren.G_DBConnection.AlterColumnToTable(
            "Langues",
            "UpdateDate",
            "TIMESTAMP",
            "ALTER TABLE `Langues` CHANGE `UpdateDate` `UpdateDate` TIMESTAMP DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP; UPDATE `Langues` SET UpdateDate = NOW() WHERE UpdateDate = '0000-00-00';",
            False
        )
        lstTriggerName.Add("Langues_BeforeDeletet")
        lstTriggerName.Add("Langues_BeforeInsert")
        lstTriggerName.Add("Langues_BeforeUpdate")

        mEvroren.G_DBConnection.AlterColumnToTable(
            "Licences",
            "UpdateDate",
            "TIMESTAMP",
            "ALTER TABLE `Licences` CHANGE `UpdateDate` `UpdateDate` TIMESTAMP DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP; UPDATE `Licences` SET UpdateDate = NOW() WHERE UpdateDate = '0000-00-00';",
            False
        )
        lstTriggerName.Add("Licences_BeforeDeletet")
        lstTriggerName.Add("Licences_BeforeInsert")
        lstTriggerName.Add("Licences_BeforeUpdate")

        mEvroren.G_DBConnection.AlterColumnToTable(
     "LienFicheClient",
     "UpdateDate",
     "TIMESTAMP",
     "ALTER TABLE `LienFicheClient` CHANGE `UpdateDate` `UpdateDate` TIMESTAMP DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP; UPDATE `LienFicheClient` SET UpdateDate = NOW() WHERE UpdateDate = '0000-00-00';",
     False
     )
        ' LienFicheClient, and LienType below, lose only their insert trigger.
        lstTriggerName.Add("LienFicheClient_BeforeInsert")

        mEvroren.G_DBConnection.AlterColumnToTable(
            "LienType",
            "UpdateDate",
            "TIMESTAMP",
            "ALTER TABLE `LienType` CHANGE `UpdateDate` `UpdateDate` TIMESTAMP DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP; UPDATE `LienType` SET UpdateDate = NOW() WHERE UpdateDate = '0000-00-00';",
            False
        )
        lstTriggerName.Add("LienType_BeforeInsert")

        mEvroren.G_DBConnection.AlterColumnToTable(
            "LogType",
            "UpdateDate",
            "TIMESTAMP",
            "ALTER TABLE `LogType` CHANGE `UpdateDate` `UpdateDate` TIMESTAMP DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP; UPDATE `LogType` SET UpdateDate = NOW() WHERE UpdateDate = '0000-00-00';",
            False
        )
        lstTriggerName.Add("LogType_BeforeDeletet")
        lstTriggerName.Add("LogType_BeforeInsert")
        lstTriggerName.Add("LogType_BeforeUpdate")

        mEvroren.G_DBConnection.AlterColumnToTable(
            "LogUsers",
            "UpdateDate",
            "TIMESTAMP",
            "ALTER TABLE `LogUsers` CHANGE `UpdateDate` `UpdateDate` TIMESTAMP DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP; UPDATE `LogUsers` SET UpdateDate = NOW() WHERE UpdateDate = '0000-00-00';",
            False
        )
        lstTriggerName.Add("LogUsers_BeforeDeletet")
        lstTriggerName.Add("LogUsers_BeforeInsert")
        lstTriggerName.Add("LogUsers_BeforeUpdate")

        mEvroren.G_DBConnection.AlterColumnToTable(
            "LstCodeSousCodes",
            "UpdateDate",
            "TIMESTAMP",
            "ALTER TABLE `LstCodeSousCodes` CHANGE `UpdateDate` `UpdateDate` TIMESTAMP DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP; UPDATE `LstCodeSousCodes` SET UpdateDate = NOW() WHERE UpdateDate = '0000-00-00';",
            False
        )
        ' Only update and insert are listed for LstCodeSousCodes; any delete trigger stays.
        lstTriggerName.Add("LstCodeSousCodes_BeforeUpdate")
        lstTriggerName.Add("LstCodeSousCodes_BeforeInsert")

        ' Here, and in lstStatusPolice, the table name starts with a lower-case lst, while the
        ' neighbouring tables use Lst. On servers where table names are case-sensitive, the name
        ' must match the stored case exactly, both in the argument and in the two statements.
        mEvroren.G_DBConnection.AlterColumnToTable(
            "lstCreanciers",
            "UpdateDate",
            "TIMESTAMP",
            "ALTER TABLE `lstCreanciers` CHANGE `UpdateDate` `UpdateDate` TIMESTAMP DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP; UPDATE `lstCreanciers` SET UpdateDate = NOW() WHERE UpdateDate = '0000-00-00';",
            False
        )
        lstTriggerName.Add("lstCreanciers_BeforeDeletet")
        lstTriggerName.Add("lstCreanciers_BeforeInsert")
        lstTriggerName.Add("lstCreanciers_BeforeUpdate")

        mEvroren.G_DBConnection.AlterColumnToTable(
           "LstMode",
           "UpdateDate",
           "TIMESTAMP",
           "ALTER TABLE `LstMode` CHANGE `UpdateDate` `UpdateDate` TIMESTAMP DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP; UPDATE `LstMode` SET UpdateDate = NOW() WHERE UpdateDate = '0000-00-00';",
           False
        )
        lstTriggerName.Add("LstMode_BeforeDeletet")
        lstTriggerName.Add("LstMode_BeforeInsert")
        lstTriggerName.Add("LstMode_BeforeUpdate")

        mEvroren.G_DBConnection.AlterColumnToTable(
           "LstProffession",
           "UpdateDate",
           "TIMESTAMP",
           "ALTER TABLE `LstProffession` CHANGE `UpdateDate` `UpdateDate` TIMESTAMP DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP; UPDATE `LstProffession` SET UpdateDate = NOW() WHERE UpdateDate = '0000-00-00';",
           False
        )
        lstTriggerName.Add("LstProffession_BeforeDeletet")
        lstTriggerName.Add("LstProffession_BeforeInsert")
        lstTriggerName.Add("LstProffession_BeforeUpdate")

        mEvroren.G_DBConnection.AlterColumnToTable(
           "LstRelationIndividu",
           "UpdateDate",
           "TIMESTAMP",
           "ALTER TABLE `LstRelationIndividu` CHANGE `UpdateDate` `UpdateDate` TIMESTAMP DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP; UPDATE `LstRelationIndividu` SET UpdateDate = NOW() WHERE UpdateDate = '0000-00-00';",
           False
        )
        lstTriggerName.Add("LstRelationIndividu_BeforeDeletet")
        lstTriggerName.Add("LstRelationIndividu_BeforeInsert")
        lstTriggerName.Add("LstRelationIndividu_BeforeUpdate")

        mEvroren.G_DBConnection.AlterColumnToTable(
           "LstSalutation",
           "UpdateDate",
           "TIMESTAMP",
           "ALTER TABLE `LstSalutation` CHANGE `UpdateDate` `UpdateDate` TIMESTAMP DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP; UPDATE `LstSalutation` SET UpdateDate = NOW() WHERE UpdateDate = '0000-00-00';",
           False
        )
        lstTriggerName.Add("LstSalutation_BeforeDeletet")
        lstTriggerName.Add("LstSalutation_BeforeInsert")
        lstTriggerName.Add("LstSalutation_BeforeUpdate")

        mEvroren.G_DBConnection.AlterColumnToTable(
           "lstStatusPolice",
           "UpdateDate",
           "TIMESTAMP",
           "ALTER TABLE `lstStatusPolice` CHANGE `UpdateDate` `UpdateDate` TIMESTAMP DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP; UPDATE `lstStatusPolice` SET UpdateDate = NOW() WHERE UpdateDate = '0000-00-00';",
           False
        )
        lstTriggerName.Add("lstStatusPolice_BeforeDeletet")
        lstTriggerName.Add("lstStatusPolice_BeforeInsert")
        lstTriggerName.Add("lstStatusPolice_BeforeUpdate")

        mEvroren.G_DBConnection.AlterColumnToTable(
           "LstStatut",
           "UpdateDate",
           "TIMESTAMP",
           "ALTER TABLE `LstStatut` CHANGE `UpdateDate` `UpdateDate` TIMESTAMP DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP; UPDATE `LstStatut` SET UpdateDate = NOW() WHERE UpdateDate = '0000-00-00';",
           False
        )
        lstTriggerName.Add("LstStatut_BeforeDeletet")
        lstTriggerName.Add("LstStatut_BeforeInsert")
        lstTriggerName.Add("LstStatut_BeforeUpdate")

        mEvroren.G_DBConnection.AlterColumnToTable(
           "Modules",
           "UpdateDate",
           "TIMESTAMP",
           "ALTER TABLE `Modules` CHANGE `UpdateDate` `UpdateDate` TIMESTAMP DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP; UPDATE `Modules` SET UpdateDate = NOW() WHERE UpdateDate = '0000-00-00';",
           False
        )
        lstTriggerName.Add("Modules_BeforeDeletet")
        lstTriggerName.Add("Modules_BeforeInsert")
        lstTriggerName.Add("Modules_BeforeUpdate")

        mEvroren.G_DBConnection.AlterColumnToTable(
           "Profils",
           "UpdateDate",
           "TIMESTAMP",
           "ALTER TABLE `Profils` CHANGE `UpdateDate` `UpdateDate` TIMESTAMP DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP; UPDATE `Profils` SET UpdateDate = NOW() WHERE UpdateDate = '0000-00-00';",
           False
        )
        lstTriggerName.Add("Profils_BeforeDeletet")
        lstTriggerName.Add("Profils_BeforeInsert")
        lstTriggerName.Add("Profils_BeforeUpdate")

        mEvroren.G_DBConnection.AlterColumnToTable(
           "Sinistres",
           "UpdateDate",
           "TIMESTAMP",
           "ALTER TABLE `Sinistres` CHANGE `UpdateDate` `UpdateDate` TIMESTAMP DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP; UPDATE `Sinistres` SET UpdateDate = NOW() WHERE UpdateDate = '0000-00-00';",
           False
        )
        lstTriggerName.Add("Sinistres_BeforeDeletet")
        lstTriggerName.Add("Sinistres_BeforeInsert")
        lstTriggerName.Add("Sinistres_BeforeUpdate")

        mEvroren.G_DBConnection.AlterColumnToTable(
           "Succursales",
           "UpdateDate",
           "TIMESTAMP",
           "ALTER TABLE `Succursales` CHANGE `UpdateDate` `UpdateDate` TIMESTAMP DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP; UPDATE `Succursales` SET UpdateDate = NOW() WHERE UpdateDate = '0000-00-00';",
           False
        )
        lstTriggerName.Add("Succursales_BeforeDeletet")
        lstTriggerName.Add("Succursales_BeforeInsert")
        lstTriggerName.Add("Succursales_BeforeUpdate")

        mEvroren.G_DBConnection.AlterColumnToTable(
           "TempLst",
           "UpdateDate",
           "TIMESTAMP",
           "ALTER TABLE `TempLst` CHANGE `UpdateDate` `UpdateDate` TIMESTAMP DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP; UPDATE `TempLst` SET UpdateDate = NOW() WHERE UpdateDate = '0000-00-00';",
           False
        )
        lstTriggerName.Add("TempLst_BeforeDeletet")
        lstTriggerName.Add("TempLst_BeforeInsert")
        lstTriggerName.Add("TempLst_BeforeUpdate")

        ' CommissionTypes is converted after the Commissions triggers are rebuilt. Those triggers
        ' are attached to Commissions, so this table's backfill UPDATE does not fire them.
        mEvroren.G_DBConnection.AlterColumnToTable(
           "CommissionTypes",
           "UpdateDate",
           "TIMESTAMP",
           "ALTER TABLE `CommissionTypes` CHANGE `UpdateDate` `UpdateDate` TIMESTAMP DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP; UPDATE `CommissionTypes` SET UpdateDate = NOW() WHERE UpdateDate = '0000-00-00';",
           False
        )
        ' The table is CommissionTypes, but its triggers are listed under the TypeCommissions_
        ' names; only those exact names are dropped.
        lstTriggerName.Add("TypeCommissions_BeforeDeletet")
        lstTriggerName.Add("TypeCommissions_BeforeInsert")
        lstTriggerName.Add("TypeCommissions_BeforeUpdate")

        ' TypeProduction is the last table converted, so every ALTER and backfill in this method
        ' has run before any queued trigger is dropped. The rebuilt DroitProducteurs trigger is
        ' attached to DroitProducteurs only, so converting this table does not fire it.
        mEvroren.G_DBConnection.AlterColumnToTable(
           "TypeProduction",
           "UpdateDate",
           "TIMESTAMP",
           "ALTER TABLE `TypeProduction` CHANGE `UpdateDate` `UpdateDate` TIMESTAMP DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP; UPDATE `TypeProduction` SET UpdateDate = NOW() WHERE UpdateDate = '0000-00-00';",
           False
        )
        lstTriggerName.Add("TypeProduction_BeforeDeletet")
        lstTriggerName.Add("TypeProduction_BeforeInsert")
        ' The list is complete after this Add. The loop below neither adds nor removes names, and
        ' it must not: changing a List(Of T) while For Each walks it raises
        ' InvalidOperationException. DROP TRIGGER with no schema prefix acts on the connection's
        ' default database.
        lstTriggerName.Add("TypeProduction_BeforeUpdate")

        '******************************************************************************************
        ' Suppression des triggers
        For Each TriggerName In lstTriggerName
            ' This loop runs last, after the triggers above are recreated, and removes only the
            ' names collected. IF EXISTS turns a name with no matching trigger into a no-op, so
            ' such a name, or one listed twice, does not stop the loop. Each name is a literal
            ' placed straight into the statement.
            mEvroren.G_DBConnection.ExecuteNonQueryDistant("DROP TRIGGER IF EXISTS " & TriggerName)
        Next
    End Sub
End Module
