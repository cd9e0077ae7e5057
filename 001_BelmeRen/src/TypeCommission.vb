' Works out a policy's commission type, either through the database function GetTypeCommissionAX
' or, in the second overload, from two dates alone. The database path first asks about the policy
' itself. It then asks about other versions of the same policy number, newest operation first, and
' stops at the first nonzero answer.
Option Strict On
Option Explicit On

Public Module TypeCommission

    ''' <summary>
    ''' Uses the connection passed in, not the global that has the same name. If every lookup gives
    ''' zero, zero is returned.
    ''' </summary>
    Function GetTypeCommission(ByRef G_DBConnection As cConnectDatabase, ByVal policeNum As String, ByVal fKClasse As String, ByVal fKFicheClient As String, ByVal noPolice As String, ByVal dateEffective As DateTime) As Integer
        Dim typeComPol As Integer = 0
        typeComPol = CInt(G_DBConnection.GetDataScalarNumeric(String.Format("SELECT `GetTypeCommissionAX`('{0}', {1}, {2})", DateExtension.ToMysqlDateString(dateEffective), ToSqlLiteral(fKFicheClient), ToSqlLiteral(policeNum)), g_Config.CommisionTauxType.RenewPolice))

        If typeComPol = 0 Then
            ' A related policy shares the class and client and has a number that matches after
            ' optional repeated D_ prefixes and _A suffixes. For example, noPolice 123 matches
            ' D_123, 123_A and D_123_A, while the current policy itself is excluded.
            Dim dt As DataTable = G_DBConnection.GetDataTable("SELECT DateEff, FKPolice, FKFicheClient FROM Operation JOIN Polices ON Polices.PoliceNum = Operation.FKPolice AND Polices.FKFicheClient = Operation.FKClient WHERE FKPolice <> " + ToSqlLiteral(policeNum) + " AND Polices.FKClasse = " + ToSqlLiteral(fKClasse) + " AND FKFicheClient = " + ToSqlLiteral(fKFicheClient) + " AND Polices.NoPolice REGEXP '^(D_)*" + Replace(Replace(noPolice, "\", "\\"), "'", "''") + "(_A)*$'" + " ORDER BY DateOp DESC;", False)
            If dt.Rows.Count > 0 Then
                For i As Integer = 0 To dt.Rows.Count - 1
                    Dim dataRow As DataRow = dt.Rows(i)
                    typeComPol = CInt(G_DBConnection.GetDataScalarNumeric(String.Format("SELECT `GetTypeCommissionAX`('{0}', {1}, {2})", DateExtension.ToMysqlDateTimeString(DateTime.Parse(dataRow.Item("DateEff").ToString())), dataRow.Item("FKFicheClient").ToString(), dataRow.Item("FKPolice").ToString()), g_Config.CommisionTauxType.NewPolice))
                    ' Setting i to the row count ends the For loop after the first nonzero type.
                    If typeComPol <> 0 Then i = dt.Rows.Count
                Next
            Else
                ' Runs only when the client-filtered query returned no rows, and drops the client
                ' condition. If rows were found but all gave zero, this wider search is not tried.
                dt = G_DBConnection.GetDataTable("SELECT DateEff, FKPolice, FKFicheClient FROM Operation JOIN Polices ON Polices.PoliceNum = Operation.FKPolice AND Polices.FKFicheClient = Operation.FKClient WHERE FKPolice <> " + ToSqlLiteral(policeNum) + " AND Polices.FKClasse = " + ToSqlLiteral(fKClasse) + " AND Polices.NoPolice REGEXP '^(D_)*" + Replace(Replace(noPolice, "\", "\\"), "'", "''") + "(_A)*$'" + " ORDER BY DateOp DESC;", False)
                If dt.Rows.Count > 0 Then
                    For i As Integer = 0 To dt.Rows.Count - 1
                        Dim dataRow As DataRow = dt.Rows(i)
                        typeComPol = CInt(G_DBConnection.GetDataScalarNumeric(String.Format("SELECT `GetTypeCommissionAX`('{0}', {1}, {2})", DateExtension.ToMysqlDateTimeString(DateTime.Parse(dataRow.Item("DateEff").ToString())), dataRow.Item("FKFicheClient").ToString(), dataRow.Item("FKPolice").ToString()), g_Config.CommisionTauxType.NewPolice))
                        If typeComPol <> 0 Then i = dt.Rows.Count
                    Next
                End If
            End If
        End If
        Return typeComPol
    End Function

    Private Function ToSqlLiteral(ByVal value As String) As String
        Return "'" + Replace(Replace(value, "\", "\\"), "'", "''") + "'"
    End Function


    ''' <summary>
    ''' DateDiff counts days from the term end to the effective date. An effective date one day
    ''' after the term end gives 1, and the same day or earlier gives 2.
    ''' </summary>
    Function GetTypeCommission(ByVal dateFinTerme1 As DateTime, ByVal dateEffectiveTrans As DateTime) As Integer
        Dim typeComPol As Integer = 0
        ' 1 = Renewal
        ' 2 = RC N1 Regular
        If (DateDiff(DateInterval.Day, dateFinTerme1, dateEffectiveTrans) > 0) Then
            '****************Renewal
            typeComPol = 1
        Else
            '***************RC N1 Regular
            typeComPol = 2
        End If
        Return typeComPol
    End Function
End Module
