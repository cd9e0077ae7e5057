''' <summary>
''' Runs one schema upgrade step in a fixed order: it calls ChangementMaxime_1_11_43 first and then
''' ChangementIxmelix_1_11_43. The second call asks the shared G_DBConnection to add an index on the
''' FKFicheClient column of each of fifteen tables.
''' </summary>
Public Module Changement_1_11
    ''' <summary>
    ''' Schema upgrade for version 1.11.43. The Zenmelia changes run before the Ixmelix indexes, so
    ''' keep that order when adding steps to either.
    ''' </summary>
    Private Sub Changement_1_11_43()
        ChangementMaxime_1_11_43()
        ChangementIxmelix_1_11_43()
    End Sub

    ''' <summary>
    ''' The fifteen calls differ only in the table name, with FKFicheClient passed as both later
    ''' arguments. Covering another table means adding one more line in the same form.
    ''' </summary>
    Private Sub ChangementIxmelix_1_11_43()
        ' The seven Auto tables come first, and the eight Habi tables follow from HabiAvenants on.
        G_DBConnection.AddIndexToTable("AutoAvenants", "FKFicheClient", "FKFicheClient")
        G_DBConnection.AddIndexToTable("AutoConducteurCondamnation", "FKFicheClient", "FKFicheClient")
        G_DBConnection.AddIndexToTable("AutoConducteurs", "FKFicheClient", "FKFicheClient")
        G_DBConnection.AddIndexToTable("AutoCreanciers", "FKFicheClient", "FKFicheClient")
        G_DBConnection.AddIndexToTable("AutoProp", "FKFicheClient", "FKFicheClient")
        G_DBConnection.AddIndexToTable("AutoRabMaj", "FKFicheClient", "FKFicheClient")
        G_DBConnection.AddIndexToTable("AutoVehicules", "FKFicheClient", "FKFicheClient")
        G_DBConnection.AddIndexToTable("HabiAvenants", "FKFicheClient", "FKFicheClient")
        G_DBConnection.AddIndexToTable("HabiBateaux", "FKFicheClient", "FKFicheClient")
        G_DBConnection.AddIndexToTable("HabiBateauxUtilisateurs", "FKFicheClient", "FKFicheClient")
        G_DBConnection.AddIndexToTable("HabiCreanciers", "FKFicheClient", "FKFicheClient")
        G_DBConnection.AddIndexToTable("HabiEmplacements", "FKFicheClient", "FKFicheClient")
        G_DBConnection.AddIndexToTable("HabiFlottantes", "FKFicheClient", "FKFicheClient")
        G_DBConnection.AddIndexToTable("HabiProp", "FKFicheClient", "FKFicheClient")
        G_DBConnection.AddIndexToTable("HabiRabMaj", "FKFicheClient", "FKFicheClient")
    End Sub
End Module
