' Pulls financing transactions from the FinancementClient service and either returns them or
' stores them as header and detail rows, and builds the email that goes with a financing change.
' Both fetch methods build an AuthentificationInformation from the caller's user name and password
' and dispose the client after a single call. PopEmailModification fills the shared _Content
' template through GetContent, then sends the message either to an in-app frmCourriel form or to
' ModuleGeneral.PopNewMail. VellatixUserNamePassword loads one employee's stored user name and
' enciphered password, and deciphers the password only when it is read.
Imports BelmeRen
Imports Libs.ServiceFinancierVellatix

Public Class Vellatix
    Inherits Financier

    ''' <summary>
    ''' Placeholders {0} to {8} match, in order, the nine arguments GetContent passes. Each label is
    ''' followed by a line break and its value, and every value but the last is followed by a blank
    ''' line.
    ''' </summary>
    Private Shared _Content As String = "Date effective (mise en vigueur): " & Environment.NewLine & "{0}" & Environment.NewLine & Environment.NewLine &
                                               "Montant total de transaction: " & Environment.NewLine & "{1}" & Environment.NewLine & Environment.NewLine &
                                               "Montant de taxe: " & Environment.NewLine & "{2}" & Environment.NewLine & Environment.NewLine &
                                               "Montant des honoraires et frais: " & Environment.NewLine & "{3}" & Environment.NewLine & Environment.NewLine &
                                               "Numéro de police: " & Environment.NewLine & "{4}" & Environment.NewLine & Environment.NewLine &
                                               "Émetteur: " & Environment.NewLine & "{5}" & Environment.NewLine & Environment.NewLine &
                                               "Numéro de contrat Vellatix: " & Environment.NewLine & "{6}" & Environment.NewLine & Environment.NewLine &
                                               "Nom de l'assuré: " & Environment.NewLine & "{7}" & Environment.NewLine & Environment.NewLine &
                                               "Adresse de l'assuré: " & Environment.NewLine & "{8}"
    ''' <summary>
    ''' Spaces here are literal group separators, but GetContent strips every space afterwards. So
    ''' 1234.5 ends up as 1234.50$, with the decimal separator taken from the current culture, and
    ''' -85 becomes -85.00$.
    ''' </summary>
    Private Const _FormatMonetaire As String = "# ### ##0.00$"
    ''' <summary>
    ''' In a custom format the slashes stand for the current culture's date separator, so the
    ''' printed separator can differ from a slash.
    ''' </summary>
    Private Const _FormatDate As String = "dd/MM/yyyy"
    ''' <summary>
    ''' Used as the subject word when the summed amounts are zero or more; _Credit is used when they
    ''' are negative.
    ''' </summary>
    Private Const _Debit As String = "Surprime"
    Private Const _Credit As String = "Crédit"
    ''' <summary>
    ''' Joined with semicolons by FormatedContactEmails into the recipient string used on both email
    ''' paths.
    ''' </summary>
    Private Shared _ContactEmails As New List(Of String) From {"info@vellatix.ca"}
    Private Shared ReadOnly Property FormatedContactEmails As String
        Get
            Return String.Join(";", _ContactEmails)
        End Get
    End Property

    ''' <summary>
    ''' Returns the service's transactions for the date range without writing to the database. Their
    ''' references are added to a new list so that the result outlives the disposed client.
    ''' </summary>
    Public Function GetAllEncaissements(ByRef connexion As cConnectDatabase, userID As Integer, userName As String, password As String, ByVal fromDate As Date, ByVal toDate As Date) As List(Of Transaction)
        Dim loAuthentificationInformation As AuthentificationInformation
        Dim resultat As New List(Of Transaction)
        Dim loClient As FinancementClient
        loAuthentificationInformation = New AuthentificationInformation With {.Password = password, .UserName = userName}
        loClient = New FinancementClient()
        ' Using disposes the client even if the service call throws.
        Using loClient
            resultat.AddRange(loClient.GetEncaissements(loAuthentificationInformation, fromDate, toDate))
        End Using

        Return resultat

    End Function

    ''' <summary>
    ''' Stores each returned transaction as one FinancementTransfert header plus one
    ''' FinancementTransfertDetails row for each of its policies.
    ''' </summary>
    Public Overrides Sub GetEncaissements(ByRef connexion As cConnectDatabase, userID As Integer, userName As String, password As String, ByVal fromDate As Date, ByVal toDate As Date)
        Dim loAuthentificationInformation As AuthentificationInformation
        Dim loClient As FinancementClient
        loAuthentificationInformation = New AuthentificationInformation With {.Password = password, .UserName = userName}
        loClient = New FinancementClient()
        Using loClient
            Dim result = loClient.GetEncaissements(loAuthentificationInformation, fromDate, toDate)
            Dim resultFields As New Dictionary(Of String, String)
            Dim pkFinancementTransfert As Integer
            For Each transaction In result
                ' A transaction is skipped if any detail row already carries its
                ' PKTransaction, so re-importing an overlapping date range does not duplicate
                ' it. A transaction with no policies gets neither a header nor a detail row.
                If Integer.Parse(connexion.GetDataScalar("SELECT COUNT(*) FROM FinancementTransfertDetails WHERE NoTransaction = '" & MySql.Data.MySqlClient.MySqlHelper.EscapeString(transaction.PKTransaction.ToString) & "'").ToString) = 0 Then
                    resultFields.Clear()
                    ' The financier key is looked up again for every new transaction.
                    resultFields.Add("FKFinancier", Financier.GetPKFinancier(connexion, FinancierIntegrationPossible.Vellatix).ToString)
                    resultFields.Add("FKUserRequestedBy", userID.ToString)
                    resultFields.Add("RequestedOn", Date.Now.ToMysqlDateTimeString)
                    ' Resetting the key makes the header insert happen on the first policy only.
                    ' For example, a transaction with 3 policies gives one header insert and 3
                    ' detail inserts, all pointing at that header's key.
                    pkFinancementTransfert = 0
                    For Each police In transaction.PoliceDetails
                        ' Insert is relied on to return the new key. If it returned 0, the next
                        ' policy would insert another header.
                        If pkFinancementTransfert = 0 Then pkFinancementTransfert = connexion.Insert("FinancementTransfert", resultFields)
                        ' The dictionary is reused for the detail fields. Every key is added again
                        ' on each pass after Clear, so Add never meets a duplicate key.
                        resultFields.Clear()
                        resultFields.Add("NoTransaction", transaction.PKTransaction.ToString)
                        resultFields.Add("DateEffective", transaction.DateOperation.ToMysqlDateTimeString)
                        ' DateEffective comes from the transaction, while DateOperation records
                        ' when the import ran.
                        resultFields.Add("DateOperation", Date.Now.ToMysqlDateTimeString)
                        resultFields.Add("FKCies", String.Empty)
                        resultFields.Add("NoContractFinancement", transaction.NoVellatix)
                        resultFields.Add("NoPoliceAssureur", police.PoliceID)
                        resultFields.Add("TypePolice", police.TypePolice)
                        resultFields.Add("Prime", police.Prime.ToString)
                        resultFields.Add("Taxe", police.Taxe.ToString)
                        resultFields.Add("NonTaxable", String.Empty)
                        resultFields.Add("Frais", police.Frais.ToString)
                        resultFields.Add("NomClient", transaction.NomClient)
                        resultFields.Add("PrenomClient", transaction.PrenomClient)
                        resultFields.Add("CreatedOn", Date.Now.ToMysqlDateTimeString)
                        resultFields.Add("FKCreatedOnByUserID", userID.ToString)
                        ' New detail rows start in the Loaded status.
                        resultFields.Add("FKFinancementTransfertDetailsStatus", CInt(FinancementDetailsStatus.Loaded).ToString)
                        resultFields.Add("FKFinancementTransfert", pkFinancementTransfert.ToString)
                        ' When the transaction has no reference number, a text built from
                        ' PKTransaction is stored in its place.
                        If Not transaction.NoReference.IsNullOrEmpty Then
                            resultFields.Add("Reference", transaction.NoReference)
                        Else
                            resultFields.Add("Reference", "Transsaction: " & transaction.PKTransaction.ToString)
                        End If
                        connexion.Insert("FinancementTransfertDetails", resultFields)
                    Next
                End If

            Next
            resultFields.Clear()
            resultFields = Nothing

        End Using
    End Sub

    ''' <summary>
    ''' Reads the branch's flag. whereSuccursale is placed as-is into the WHERE clause, so it must
    ''' be a complete SQL condition. The query runs through mDeltek.G_DBConnection rather than the
    ''' connexion argument.
    ''' </summary>
    Public Shared Function HasAccesAConsoleVellatix(connexion As cConnectDatabase, whereSuccursale As String, idSuccursale As String) As Boolean
        Dim sql As String = "SELECT AccesAConsoleVellatix FROM Succursales WHERE {0} AND ID = {1}"
        Return CBool(mDeltek.G_DBConnection.GetDataScalar(String.Format(sql, whereSuccursale, idSuccursale), False))
    End Function

    Public Shared Sub PopEmailModification(typeAction As VellatixActionType, factureFilePath As String, dateEffective As Date, montantTotal As Decimal, montantTaxe As Decimal, montantHonnoraireEtFrais As Decimal, numeroPoliceAssureur As String, nomAssureur As String, numeroContratVellatix As String, nomAssuree As String, adressDeAssure As String, ByRef m_user As cEmployee, numPolice As Integer, FkFicheClient As Integer)
        Dim description As String
        Dim content As String = GetContent(dateEffective, montantTotal, montantTaxe, montantHonnoraireEtFrais, numeroPoliceAssureur, nomAssureur, numeroContratVellatix, nomAssuree, adressDeAssure)
        description = String.Empty
        ' The sign of the summed amounts picks the subject word. For example, 100 + 15 + (-200) =
        ' -85 picks _Credit, and a sum of exactly 0 picks _Debit.
        If montantTotal + montantTaxe + montantHonnoraireEtFrais >= 0 Then
            description = _Debit
        Else
            description = _Credit
        End If

        ' The in-app email path needs both the licence option and the employee's EmailPersonalise
        ' setting; otherwise the external mail path is used.
        If mDeltek.g_Licence.HasAccessEmailPersonalise AndAlso m_user.GetDataEmployer("EmailPersonalise") Then
            ' Open forms are keyed by "frmCourriel" plus the client key. An email already open for
            ' this client only gains the invoice attachment and keeps its existing subject and
            ' body.
            If mDeltek.g_OpenForms.ContainsKey("frmCourriel" & FkFicheClient.ToString) Then
                Dim courrielOuvert As frmCourriel = CType(mDeltek.g_OpenForms.Item("frmCourriel" & FkFicheClient.ToString), frmCourriel)
                courrielOuvert.AjoutAttachement(factureFilePath)
                courrielOuvert.Focus()
            Else
                Dim nouveauCourriel As New frmCourriel(m_user, FkFicheClient, numPolice, typeAction.ToString & " " & description, content, New List(Of String) From {factureFilePath}, FormatedContactEmails)
                ' The form is registered under its Name plus the client key. This matches the
                ' lookup key above only when that Name is "frmCourriel".
                mDeltek.GS_OpenForm(nouveauCourriel, nouveauCourriel.Name & FkFicheClient.ToString, True)
            End If

        Else
            ' The empty list is passed as the first argument, and the contact addresses go in the
            ' next one.
            ModuleGeneral.PopNewMail(New List(Of String), FormatedContactEmails, typeAction.ToString & " " & description, content, factureFilePath)
        End If
    End Sub

    Private Shared Function GetContent(dateEffective As Date, montantTotal As Decimal, montantTaxe As Decimal, montantHonnoraireEtFrais As Decimal, numeroPoliceAssureur As String, nomAssureur As String, numeroContratVellatix As String, nomAssuree As String, adressDeAssure As String) As String
        ' Every space is removed from the formatted date and amounts, which undoes the group
        ' spacing of _FormatMonetaire. The text values are inserted unchanged.
        Return String.Format(_Content,
                             dateEffective.ToString(_FormatDate).Replace(" ", String.Empty), '{0}
                             montantTotal.ToString(_FormatMonetaire).Replace(" ", String.Empty), '{1}
                             montantTaxe.ToString(_FormatMonetaire).Replace(" ", String.Empty), '{2}
                             montantHonnoraireEtFrais.ToString(_FormatMonetaire).Replace(" ", String.Empty), '{3}
                             numeroPoliceAssureur, '{4}
                             nomAssureur, '{5}
                             numeroContratVellatix, '{6}
                             nomAssuree, '{7}
                             adressDeAssure) '{8}
    End Function
End Class

''' <summary>
''' Holds one employee's credentials for the financing service, read from the Employers table.
''' </summary>
Public Class VellatixUserNamePassword
    Private _UserName As String
    Private _password As String

    Public Property UserName() As String
        Get
            Return _UserName
        End Get
        Set(ByVal value As String)
            _UserName = value
        End Set
    End Property

    ''' <summary>
    ''' Deciphers the stored value on every read and disposes the Cryptographie object afterwards,
    ''' so the plain password is never kept in a field.
    ''' </summary>
    Public ReadOnly Property Password As String
        Get
            Using crypto As New Cryptographie
                Return crypto.Decipher(_password)
            End Using
        End Get

    End Property

    ''' <summary>
    ''' Only the first matching row is used. If no employee matches userID, both fields stay
    ''' Nothing. The query runs through mDeltek.G_DBConnection rather than the connexion argument.
    ''' </summary>
    Public Sub New(userID As Integer, connexion As cConnectDatabase)
        Dim dt As cEvrorenDataTable = mDeltek.G_DBConnection.GetDataTable("SELECT VellatixUserName, VellatixPassword FROM Employers WHERE PKEmployer = " & userID.ToString, False)
        If dt.Rows.Count > 0 Then
            UserName = dt.Rows(0)("VellatixUserName").ToString
            _password = dt.Rows(0)("VellatixPassword").ToString
        End If
    End Sub

End Class
