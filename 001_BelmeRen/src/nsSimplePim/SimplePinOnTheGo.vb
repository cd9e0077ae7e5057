' Builds a SimplePIN request link for an operation and records it on Operation. ClientsDelaisURL
' acts only when no Operation row matches the operation number and invoice: it loads the
' financier's settings, calls AddOrUpdateCustommer, then builds and stores the link.
Imports BelmeRen.nsSimplePim.SimplePINv2

Namespace nsSimplePim
Public Module SimplePinOnTheGo

    Function ClientsDelaisURL(PKClient As Integer, PkFinancier As Integer, NumOper As String, NoFacture As String) As String
        Dim result As String
        Dim infoPin As InfoSimplePin
        Dim swap As String
        Dim swap1 As String

        ' When a matching row exists, nothing runs and the function returns Nothing.
        If G_DBConnection.GetDataScalarNumeric("SELECT COUNT(*) FROM Operation WHERE NumOperation = '" & EscapeSql(NumOper) & "' AND NoFacture='" & EscapeSql(NoFacture) & "';", 0) = 0 Then
            infoPin = LoadInfoSimplePIN(PkFinancier)
            AddOrUpdateCustommer(PKClient, infoPin, True)
            ' The query string alone becomes SimplePinUuid; the full link, on a host named after
            ' the CurrentDBName setting, becomes SimplePinUrl.
            swap1 = "NF=" & NoFacture & "&NuO=" & NumOper & "&PC=" & PKClient & "&PFn=" & PkFinancier & ""
            swap = "https://" & g_Settings("CurrentDBName") & ".evroren.example/SimplePin/Demande.php?" & swap1
            result = swap

            G_DBConnection.ExecuteNonQueryDistant("UPDATE Operation AS O  SET O.SimplePinUrl='" & EscapeSql(swap) & "', O.SimplePinUuid='" & EscapeSql(swap1) & "'" & _
                                                  " WHERE O.NumOperation = '" & EscapeSql(NumOper) & "' AND O.NoFacture='" & EscapeSql(NoFacture) & "';")
        End If
        Return result
    End Function

    ''' <summary>
    ''' Nothing becomes an empty string; other text is escaped by MySqlHelper for single-quoted SQL
    ''' literals.
    ''' </summary>
    Private Function EscapeSql(value As String) As String
        If value Is Nothing Then Return String.Empty
        Return Global.MySql.Data.MySqlClient.MySqlHelper.EscapeString(value)
    End Function

End Module
End Namespace
