''' <summary>
''' Pushes the ToBeDeleted date of a client's paperless files to eight years after DateDebut,
''' leaving unchanged any row whose date is already that late.
''' </summary>
Public Module UpdateSansPapier

    Public Sub ResetSansPapierExpireDate(DateDebut As DateTime, FicheClient As Integer)
        Dim DateFin As DateTime = DateDebut.AddYears(8)
        Dim sQuery As String = "UPDATE FilesSansPapier SET ToBeDeleted = '{0}' WHERE ToBeDeleted < '{0}' AND FKFicheClient = {1};"
        Dim sSQLQuery = String.Format(sQuery, DateFin.ToString("yyyy-MM-dd"), FicheClient.ToString)
        G_DBConnection.ExecuteNonQueryDistant(sSQLQuery)
    End Sub
End Module
