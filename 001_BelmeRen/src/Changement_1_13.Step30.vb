' Adds contribution maxima to GLInfoImpot and a phone column to Taches. For licences with
' accounting access, it also makes sure a 2017 GLInfoImpot row exists with both new maxima filled.
' Changement_1_13_30 runs the Maxime block before the David block.
Partial Public Module Changement_1_13

    Private Sub Changement_1_13_30()
        ChangementMaxime_1_13_30()
        ChangementDavid_1_13_30()
    End Sub

    Private Sub ChangementMaxime_1_13_30()
        G_DBConnection.AddColumnToTable("GLInfoImpot", "AEContribMax", "ALTER TABLE `GLInfoImpot`   
  ADD COLUMN `AEContribMax` DECIMAL(12,2) NULL AFTER `AEMax`,
  ADD COLUMN `RRQContribMax` DECIMAL(12,2) NULL AFTER `RRQMax`;", True, "DATABASE()")

        If (g_Licence.HasAccesToComptabilite) Then
            ' With no 2017 row, one full row is inserted with both new maxima already set, so the
            ' update branch is not needed for it.
            If (G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM GLInfoImpot WHERE Annee = 2017;", 0) = 0) Then
                Dim val As New Dictionary(Of String, String)
                val.Add("Annee", "2017")
                val.Add("AEMax", "51300")
                val.Add("AEContribMax", "651.51")
                val.Add("RQAPMax", "72500")
                val.Add("RRQMax", "55300")
                val.Add("RRQContribMax", "2797.20")
                val.Add("ImpotFedMin", "11635")
                val.Add("ImpotProvMin", "11635")
                val.Add("FKEmployerCreer", "1")
                G_DBConnection.Insert("GLInfoImpot", val)
            Else
                ' IFNULL turns a NULL RRQContribMax into -1, so only a row still missing it gets
                ' both maxima. AEContribMax is written alongside it but not tested.
                If (G_DBConnection.GetDataScalar("SELECT IFNULL(RRQContribMax,-1) FROM GLInfoImpot WHERE Annee = 2017;", -1) < 0) Then
                    Dim val As New Dictionary(Of String, String)
                    val.Add("RRQContribMax", "2797.20")
                    val.Add("AEContribMax", "651.51")
                    G_DBConnection.Update("GLInfoImpot", val, "Annee = 2017", False)
                End If
            End If
        End If

        G_DBConnection.AddColumnToTable("Taches", "NoTelephone", "ALTER TABLE `Taches` ADD COLUMN `NoTelephone` VARCHAR(15) CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `FkEmployerDeQui`;", True, "DATABASE()")
    End Sub

End Module
