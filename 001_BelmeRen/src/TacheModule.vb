''' <summary>
''' Finds who is responsible for tasks and moves rows of Taches through their life. The GetAQuis
''' overloads map a ResponsableTache code to employee keys as strings: either one producer key or a
''' module's comma-separated responsible list. PrendreTache finds the next open, unheld task, while
''' CompleteTache, RepousserTache and LibereTache write archive, postpone and release changes
''' through G_DBConnection.
''' </summary>
Public Module TacheModule

    ''' <summary>
    ''' Producteur returns the row's FKEmployer, ResponsableModule reads the responsible list of the
    ''' row's module, and any other code returns an empty list.
    ''' </summary>
    Public Function GetAQuis(ByRef ResponsableTache As Integer, ByRef PoliceInfo As DataRow) As List(Of String)
        Dim result As New List(Of String)
        Dim swap As String

        Select Case ResponsableTache
            Case e_ResponsableTache.Producteur
                ' Producteur
                result.Add(PoliceInfo("FKEmployer").ToString)
            Case e_ResponsableTache.ResponsableModule
                ' Autre...
                swap = G_DBConnection.GetDataScalar("SELECT FKListResponsable FROM Modules WHERE PkModule = " & PoliceInfo("FKModule").ToString).ToString
                ' A stored "4,9,15" becomes {"4","9","15"}; an empty column yields one empty
                ' string element.
                result = New List(Of String)(swap.Split(","c))
        End Select

        Return result
    End Function

    ''' <summary>
    ''' Here the code comes from the client's branch (Succursales), not from the caller.
    ''' </summary>
    Public Function GetAQuis(ByRef FKFicheClient As Integer, ByRef FkPolice As Integer) As List(Of String)
        Dim swap As DataTable
        Dim SwapList As String
        Dim Result As New List(Of String)

        ' FkPolice is compared with Polices.PoliceNum; since that test is in WHERE, a client
        ' without such a policy gives no row rather than a row of nulls.
        swap = G_DBConnection.GetDataTable(String.Format("SELECT S.ResponsableTache,M.FKListResponsable,FC.FKEmploye AS FKProdFC,P.FKEmployer AS FKProdPol " & _
                                                    "FROM FicheClient AS FC " & _
                                                    "LEFT JOIN Succursales AS S ON FC.FkSucc=S.ID " & _
                                                    "LEFT JOIN Modules AS M ON FC.FKModule=M.PKModule " & _
                                                    "LEFT JOIN Polices AS P ON FC.PKFicheClient=P.FKFicheClient " & _
                                                    "WHERE FC.PKFicheClient= {0} AND P.PoliceNum={1};", FKFicheClient, FkPolice), False)
        ' Only the first row counts; no row, or an unhandled code, leaves the list empty.
        If swap.Rows.Count > 0 Then
            Select Case CInt(swap.Rows(0)("ResponsableTache"))
                Case e_ResponsableTache.Producteur
                    ' Producteur
                    Result.Add(swap.Rows(0)("FKProdPol").ToString)
                Case e_ResponsableTache.ResponsableModule
                    ' AutreModule
                    SwapList = swap.Rows(0)("FKListResponsable").ToString
                    Result = New List(Of String)(SwapList.Split(","c))
            End Select
        End If

        Return Result
    End Function

    ''' <summary>
    ''' Producteur takes the client file's FKEmploye rather than a policy's FKEmployer.
    ''' </summary>
    Public Function GetAQuis(ByRef FKFicheClient As Integer) As List(Of String)
        Dim swap As DataTable
        Dim SwapList As String
        Dim Result As New List(Of String)

        swap = G_DBConnection.GetDataTable(String.Format("SELECT S.ResponsableTache,M.FKListResponsable,FC.FKEmploye AS FKProdFC " & _
                                                    "FROM FicheClient AS FC " & _
                                                    "LEFT JOIN Succursales AS S ON FC.FkSucc=S.ID " & _
                                                    "LEFT JOIN Modules AS M ON FC.FKModule=M.PKModule " & _
                                                    "WHERE FC.PKFicheClient= {0} ;", FKFicheClient), False)
        If swap.Rows.Count > 0 Then
            Select Case CInt(swap.Rows(0)("ResponsableTache"))
                Case e_ResponsableTache.Producteur
                    ' Producteur
                    Result.Add(swap.Rows(0)("FKProdFC").ToString)
                Case e_ResponsableTache.ResponsableModule
                    ' AutreModule
                    SwapList = swap.Rows(0)("FKListResponsable").ToString
                    Result = New List(Of String)(SwapList.Split(","c))
            End Select
        End If

        Return Result
    End Function

    ''' <summary>
    ''' The earliest open task due today or before that nobody holds; 0 when there is none. Showing
    ''' it marks it held (ucVirageStart.ShowTache).
    ''' </summary>
    Public Function PrendreTache() As Integer
        ' DATE() drops the time, so a task due at 23:00 today already qualifies in the morning;
        ' nothing here sets FKEmployerOpenBy.
        Return EvrorenCInt(G_DBConnection.GetDataScalar("SELECT PkTache FROM Taches WHERE ArchiveTache = 0 AND FKEmployerOpenBy IS NULL AND DATE(DatePour) <= DATE(NOW()) ORDER BY DatePour LIMIT 1", 0), 0)
    End Function

    ''' <summary>
    ''' Archives the task with the completing employee's key, as ucLigneTache does.
    ''' </summary>
    Public Sub CompleteTache(ByVal PKTache As Integer, ByVal FKEmployer As Integer)
        ' ArchiveTache takes the employee key, so any non-zero value means archived and
        ' PrendreTache's ArchiveTache = 0 test skips the task; an FKEmployer of 0 leaves it open.
        G_DBConnection.ExecuteNonQueryDistant("UPDATE Taches SET ArchiveTache = " & FKEmployer.ToString & ", FkEmployerModifi = " & FKEmployer.ToString & ", FKEmployerOpenBy = NULL, DateModifier = '" & DateExtension.ToMysqlDateTimeString(G_DBConnection.GetCurrentDateTime) & "' WHERE PkTache = " & PKTache.ToString)
    End Sub

    ''' <summary>
    ''' Moves the task one day past the later of its due date and now.
    ''' </summary>
    Public Sub RepousserTache(ByVal PKTache As Integer, ByVal FKEmployer As Integer)
        Dim Now As Date = G_DBConnection.GetCurrentDateTime
        Dim Pour As Date = EvrorenCDate(G_DBConnection.GetDataScalar("SELECT DatePour FROM Taches WHERE PkTache = " & PKTache.ToString))
        ' A task due two days ago, with now at 14:00, moves to tomorrow at 14:00; a task due next
        ' week moves to the day after that date.
        If Pour < Now Then Pour = Now
        ' FKEmployerOpenBy is left as it is; only the date and modifier fields change.
        G_DBConnection.ExecuteNonQueryDistant("UPDATE Taches SET DatePour = '" & DateExtension.ToMysqlDateTimeString(Pour.AddDays(1)) & "', FkEmployerModifi = " & FKEmployer.ToString & ", DateModifier = '" & DateExtension.ToMysqlDateTimeString(Now) & "' WHERE PkTache = " & PKTache.ToString)
    End Sub

    ''' <summary>
    ''' The task stays open with its date, so PrendreTache can return it again.
    ''' </summary>
    Public Sub LibereTache(ByVal PKTache As Integer)
        G_DBConnection.ExecuteNonQueryDistant("UPDATE Taches SET FKEmployerOpenBy = NULL WHERE PkTache = " & PKTache.ToString)
    End Sub

End Module
