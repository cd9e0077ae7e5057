''' <summary>
''' Loads and saves a client's email list. Find reads the Courriel field of one Clients row and
''' passes it to ParseEmail. ParseEmail looks up those keys in the eMail and eMailType tables and
''' builds Email objects, each with a type acronym in the requested language.
''' GenerateEmailForDatabase goes the other way and turns a set of Email objects into one delimited
''' string.
''' </summary>
Public Class Client

    Property ID As Integer
    Property Emails As List(Of Email) = New List(Of Email)

    Public Shared Function Find(ByVal clientID As Integer, ByVal connexion As cConnectDatabase, ByRef Langue As String) As Client
        Dim returnClient As Client
        Dim dtTmp As DataTable = connexion.GetDataTable("SELECT Courriel FROM Clients WHERE PKClient = " & clientID, False)

        If dtTmp.Rows.Count > 0 Then
            returnClient = New Client
            returnClient.ID = clientID
            ' Only the first matching row is used; with no row Find returns Nothing rather than an
            ' empty client.
            returnClient.Emails = ParseEmail(dtTmp.Rows(0).Item("Courriel").ToString(), Langue).ToList()
            Return returnClient
        End If

        Return Nothing
    End Function

    Public Shared Function ParseEmail(ByVal emails As String, ByRef langue As String) As IEnumerable(Of Email)
        Dim lstEmails As List(Of Email) = New List(Of Email)()
        If Not String.IsNullOrEmpty(emails.Trim()) Then
            ' FIND_IN_SET treats emails as a comma-separated list of PKeMail keys, and the acronym
            ' column is picked by appending langue to "Acronyme", so langue must be FR or EN or
            ' the row lookup fails.
            For Each EmailRow As DataRow In G_DBConnection.GetDataTable("SELECT E.eMail, ET.AcronymeFR, ET. AcronymeEN FROM eMail AS E LEFT JOIN eMailType AS ET ON ET.PKeMailType = E.FKeMailType WHERE FIND_IN_SET(PKeMail, '" & emails.MySQLEscape & "') > 0", False).Rows
                lstEmails.Add(New Email() With {
                    .Type = EmailRow("Acronyme" + langue).ToString(),
                    .ak = EmailRow("eMail").ToString()
                })
            Next
        End If
        Return lstEmails
    End Function
    Public Shared Function GenerateEmailForDatabase(ByVal emails As IEnumerable(Of Email)) As String
        Dim strEmail As List(Of String) = New List(Of String)()
        For Each Email As Email In emails
            strEmail.Add(Email.Type + "\\\\\" + Email.ak)
        Next
        ' Every entry, including the last, is followed by the separator: two emails give
        ' "A\\\\\x|||||B\\\\\y|||||", and an empty input gives just "|||||".
        Return String.Join("|||||", strEmail) + "|||||"
    End Function
End Class
