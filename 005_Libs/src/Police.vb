' Posts accounting operations for insurance policies straight into the MySQL tables through the
' shared G_DBConnection. These cover full-window cancellations, financing transfers, pre-billing
' (PRE rows), spreading ACP payments over owed operations, quote-link query strings and a one-off
' tax-rate migration. Nearly every routine inserts one or more Operation rows, stamps NumOperation
' with a key where it is empty, then moves the Polices balance columns (Solde, SoldePrime,
' SoldeTax, SoldeHon, SoldeNonTax, SoldeFraisDivers) by the same amounts, adding Frais or Factures
' rows where needed. The acompte routines walk two row sets in step and change the in-memory
' DataRows to carry leftovers from one call to the next.
Imports BelmeRen
Imports BelmeRen.mEvroren

''' <summary>
''' Every member is Shared, so all state lives in the database tables and in the DataRow objects
''' handed between the private helpers.
''' </summary>
Public Class Police
    ''' <summary>
    ''' Reverses, in one new operation, everything posted on a client's policy inside a date window.
    ''' It sums the matching Operation rows, inserts their negation through SaveOperation, moves the
    ''' Polices balances, optionally invoices the change, stamps the new balances on the operation
    ''' and inverts the window's Frais rows. It returns the new PkOperation. operationToSkip must
    ''' not be Nothing, because Any is called on it, and the client and policy keys must exist,
    ''' because several lookups take Rows(0) directly.
    ''' </summary>
    Public Shared Function AnnulationEnPlein(ByVal raisonCode As String, ByVal raisonDescription As String, ByVal ficheClient As Integer, ByVal police As Integer, _
                                      ByVal fromDate As Date, ByVal toDate As Date, ByRef user As cEmployee, ByVal operationToSkip As List(Of Integer), Optional ByVal noFacture As String = "") As Integer

        ' The window is half-open (DateEff >= fromDate and < toDate), so an operation dated
        ' exactly on toDate stays out; placeholder {4} takes the optional exclusion clause.
        Dim whereSql As String = " WHERE O.`Code` IN ('A', 'DEP', 'N', 'R', 'P', 'Q', 'X') AND O.DateEff >= '{0}' AND O.DateEff < '{1}' AND O.FKClient = {2} AND O.FkPolice = {3} {4}"

        ' Dates are formatted as yyyy-MM-dd, so any time part is dropped. For operationToSkip {12,
        ' 15}, placeholder {4} becomes AND PKOperation NOT IN (12,15); an empty list leaves it
        ' blank. whereSql is reused unchanged for the Frais copy at the end, so both steps see the
        ' same set of operations.
        whereSql = String.Format(whereSql, fromDate.ToString("yyyy-MM-dd"), toDate.ToString("yyyy-MM-dd"), ficheClient, police, If(operationToSkip.Any(), "AND PKOperation NOT IN (" & String.Join(",", operationToSkip) & ")", String.Empty))

        ' Every total is negated, so the single aggregate row already holds the reversing amounts:
        ' operations with MontantBrut 100 and 50 give MontantBrut -150. The inner IFNULL treats a
        ' null column as 0, and the outer one turns the NULL that SUM returns over no rows into 0.
        ' Fees are split by HonPayedByCie: company-paid ones go to the *ByCie columns, the rest to
        ' Honoraire, Hon1Montant and Hon2Montant. GROUP_CONCAT lists the keys of the summed
        ' operations.
        Dim columnSql As String = "SELECT " & _
                                    " - IFNULL(SUM(IFNULL(MontantBrut,0)),0) AS 'MontantBrut'," & vbNewLine & _
                                    "- IFNULL(SUM(IFNULL(MontantComiComp,0)),0) AS 'MontantComiComp', " & vbNewLine & _
                                    "- IFNULL(SUM(IFNULL(NonTaxable,0)),0) AS 'NonTaxable', " & vbNewLine & _
                                    "- IFNULL(SUM(IFNULL(MontantTaxe,0)),0) AS 'MontantTaxe', " & vbNewLine & _
                                    "- IFNULL(SUM(IFNULL(MontantComiProd,0)),0) AS 'MontantComiProd', " & vbNewLine & _
                                    "- IFNULL(SUM(IFNULL(MontantComiUser,0)),0) AS 'MontantComiUser', " & vbNewLine & _
                                    "- IFNULL(SUM(IF(HonPayedByCie, 0, IFNULL(Honoraire,0))),0) AS 'Honoraire'," & vbNewLine & _
                                    "- IFNULL(SUM(IF(HonPayedByCie, 0, IFNULL(Hon1Montant,0))),0) AS 'Hon1Montant'," & vbNewLine & _
                                    "- IFNULL(SUM(IF(HonPayedByCie, 0, IFNULL(Hon2Montant,0))),0) AS 'Hon2Montant'," & vbNewLine & _
                                    "- IFNULL(SUM(IF(HonPayedByCie, IFNULL(Honoraire,0),0)),0) AS 'HonoraireByCie'," & vbNewLine & _
                                    "- IFNULL(SUM(IF(HonPayedByCie, IFNULL(Hon1Montant,0),0)),0) AS 'Hon1ByCie'," & vbNewLine & _
                                    "- IFNULL(SUM(IF(HonPayedByCie, IFNULL(Hon2Montant,0),0)),0) AS 'Hon2ByCie'," & vbNewLine & _
                                    "- IFNULL(SUM(IFNULL(FDMontant,0)),0) AS 'FDMontant', " & vbNewLine & _
                                    "  GROUP_CONCAT(PKOperation) AS OperationIDs " & vbNewLine & _
                                  "FROM Operation AS O"



        ' Rows(0) throws when the client or policy key matches nothing; currentPolice supplies
        ' FKMode and the fields copied into the new operation.
        Dim currentFicheClient = G_DBConnection.GetDataTable("SELECT * FROM FicheClient WHERE PKFicheClient = " & ficheClient, False).Rows(0)
        Dim currentPolice = G_DBConnection.GetDataTable("SELECT * FROM Polices WHERE FKFicheClient = " & ficheClient & " AND PoliceNum = " & police, False).Rows(0)

        ' An aggregate with no GROUP BY always returns exactly one row, so when no operation falls
        ' in the window the amounts are all 0 and OperationIDs is NULL.
        Dim OperationTable As DataTable = G_DBConnection.GetDataTable(columnSql & whereSql, False)
        Dim OperationRow As DataRow = OperationTable.Rows(0)

        ' TotalHon holds only the negated fees not paid by the company; the company-paid part is
        ' written as a separate operation inside SaveOperation and is not added to the balances in
        ' this method.
        Dim TotalHon As Decimal = Decimal.Parse(OperationRow("Honoraire").ToString())
        Dim TauxTaxe As Decimal = 0
        ' The rate is the tax over the taxable part, in percent. MontantBrut -1000, NonTaxable
        ' -200 and MontantTaxe -72 give -72 / (-1000 + 200) * 100 = 9. When MontantBrut is 0 the
        ' rate stays 0.
        If Decimal.Parse(OperationRow("MontantBrut").ToString()) <> 0 Then
            TauxTaxe = mDeltek.EvrorenCDec((Decimal.Parse(OperationRow("MontantTaxe").ToString()) / (Decimal.Parse(OperationRow("MontantBrut").ToString()) - Decimal.Parse(OperationRow("NonTaxable").ToString()))) * 100.0)
        End If

        ' The reversing operation is inserted before any balance moves; its key is used below to
        ' stamp the balances, carry the invoice number and own the inverted Frais rows.
        Dim NumOper As Integer = SaveOperation(user, OperationRow, currentPolice, currentFicheClient, ficheClient, police, toDate, fromDate, raisonCode, raisonDescription, TauxTaxe)

        Dim GroupIds As New List(Of String)
        GroupIds = OperationRow("OperationIDs").ToString().Split(New String() {","}, StringSplitOptions.None).ToList
        GroupIds.Remove(NumOper.ToString())

        If Not GroupIds.Any() Then
            GroupIds.Add("-1")
        End If

        ' OperFD is the negated sum of FDMontant over the window; it moves Solde, SoldeFraisDivers
        ' and the invoice total.
        Dim OperFD As Decimal = mDeltek.EvrorenCDec(OperationRow("FDMontant").ToString())

        Dim PolUpdate As New Dictionary(Of String, String)
        Dim rowPol As DataRow
        ' These are the current balance values that the update below adds the reversal to.
        rowPol = G_DBConnection.GetDataTable("SELECT * FROM Polices WHERE PoliceNum = " & police & " AND FKFicheClient = " & ficheClient, False).Rows(0)

        ' The policy status is written as 2 in the same update as the balances.
        PolUpdate.Add("FKStatusPolice", "2")

        Dim DiffBrut As Decimal = 0
        Dim DiffNoTax As Decimal = 0
        Dim DiffTaxe As Decimal = 0
        Dim NewValue As Decimal = 0

        ' Premium, non-taxable and tax balances move only when the policy's FKMode equals
        ' g_PKAgence. For any other mode those three balances are written back unchanged (old
        ' value plus 0) and DiffBrut, DiffNoTax and DiffTaxe stay 0, so only fees and FD reach
        ' Solde and the invoice.
        If mDeltek.EvrorenCInt(currentPolice("FKMode").ToString(), 0) = g_PKAgence Then

            PolUpdate.Add("SoldeNonTax", DoubleAddition(rowPol("SoldeNonTax").ToString(), OperationRow("NonTaxable").ToString()).ToString())
            DiffNoTax = Decimal.Parse(OperationRow("NonTaxable").ToString())

            PolUpdate.Add("SoldePrime", DoubleAddition(rowPol("SoldePrime").ToString(), OperationRow("MontantBrut").ToString()).ToString())
            DiffBrut = Decimal.Parse(OperationRow("MontantBrut").ToString())

            PolUpdate.Add("SoldeTax", DoubleAddition(rowPol("SoldeTax").ToString(), OperationRow("MontantTaxe").ToString()).ToString())
            DiffTaxe = Decimal.Parse(OperationRow("MontantTaxe").ToString())

        Else

            PolUpdate.Add("SoldeNonTax", DoubleAddition(rowPol("SoldeNonTax").ToString(), "0").ToString())
            DiffNoTax = 0D

            PolUpdate.Add("SoldePrime", DoubleAddition(rowPol("SoldePrime").ToString(), "0").ToString())
            DiffBrut = 0D

            PolUpdate.Add("SoldeTax", DoubleAddition(rowPol("SoldeTax").ToString(), "0").ToString())
            DiffTaxe = 0D

        End If

        ' Solde moves by premium, tax, FD and fees, but not by NonTaxable. Agency example: Solde
        ' 1200 with DiffBrut -1000, DiffTaxe -90, OperFD -25 and TotalHon -50 gives 35. In another
        ' mode the same data gives 1200 - 25 - 50 = 1125.
        NewValue = mDeltek.EvrorenCDec(Decimal.Parse(rowPol("Solde").ToString()) + DiffBrut + DiffTaxe + OperFD + TotalHon)
        PolUpdate.Add("Solde", NewValue.ToString())

        PolUpdate.Add("SoldeHon", (Decimal.Parse(rowPol("SoldeHon").ToString()) + TotalHon).ToString())
        ' OperFD is formatted with two decimals and parsed back, so SoldeFraisDivers receives the
        ' amount rounded to cents, while Solde above used the unrounded value.
        PolUpdate.Add("SoldeFraisDivers", (Decimal.Parse(rowPol("SoldeFraisDivers").ToString()) + Decimal.Parse(OperFD.ToString("0.00"))).ToString())
        ' All balance columns and the status go out in one update keyed on PoliceNum and
        ' FKFicheClient.
        G_DBConnection.Update("Polices", PolUpdate, "PoliceNum = " & police & " AND FKFicheClient = " & ficheClient, False)

        ' The Frais types X and - are passed to SaveFacture; LstTypeFrais2 refers to the same list
        ' object, not a copy.
        Dim LstTypeFrais As New List(Of String)
        LstTypeFrais.Add("X")
        LstTypeFrais.Add("-")
        Dim LstTypeFrais2 As List(Of String) = LstTypeFrais

        'Facture
        Dim numeroFacture As String = String.Empty
        ' An invoice is made when the policy is in agency mode or when the fee or FD reversal is
        ' non-zero. Otherwise numeroFacture stays empty, and the operation and the copied Frais
        ' carry an empty invoice number.
        If (mDeltek.EvrorenCInt(currentPolice("FKMode").ToString(), 0) = g_PKAgence) Or (TotalHon <> 0) Or (OperFD <> 0) Then
            Dim notes As String = String.Empty
            ' The invoice total is the same sum that moved Solde above; premium, non-taxable, tax,
            ' fees, rate and FD are also passed separately, and noFacture is forwarded unchanged.
            numeroFacture = Facture.SaveFacture(currentFicheClient, user, police, "No", DiffBrut + DiffTaxe + OperFD + TotalHon, DiffBrut, DiffNoTax, DiffTaxe, TotalHon, LstTypeFrais2, notes, TauxTaxe, OperFD, noFacture)
        End If

        ' The operation records the policy balances as they stand after this cancellation, read
        ' from the dictionary just written, so this step must follow the policy update.
        Dim UpdateOper As New Dictionary(Of String, String)
        UpdateOper.Add("SoldeTotal", PolUpdate("Solde").ToString())
        UpdateOper.Add("SoldePrime", PolUpdate("SoldePrime").ToString())
        UpdateOper.Add("SoldeTax", PolUpdate("SoldeTax").ToString())
        UpdateOper.Add("SoldeHon", PolUpdate("SoldeHon").ToString())
        UpdateOper.Add("SOldeFD", PolUpdate("SoldeFraisDivers").ToString())
        UpdateOper.Add("NoFacture", numeroFacture)
        G_DBConnection.Update("Operation", UpdateOper, " PkOperation = " & NumOper.ToString(), False)

        Dim SqlStr As String = "INSERT INTO Frais (`FKCabinet`,`FKFicheClient`,`FKPolice`,`FKOper`,`FKFacture`,`FKTypeFrais`,`Montant`,`Pourcent`,`Taxe`,`DateEff`) "

        ' Copies each Frais row of the window's operations with Montant and Taxe negated, pointing
        ' at the new operation and invoice number, dated NOW(). The LEFT JOIN to Operation as O
        ' exposes the O. columns that whereSql filters on. The invoice number is escaped because
        ' it sits inside quotes.
        Dim SqlStr2 As String = "(SELECT F.`FKCabinet`, F.`FKFicheClient`, F.`FKPolice`, " & NumOper & " AS FKOper, '" & EchapperSql(numeroFacture) & "' AS FKFacture, F.`FKTypeFrais`, (F.`Montant` * -1) AS MontantInv, F.Pourcent, (F.`Taxe` * -1) AS TaxeInv, NOW() FROM Frais AS F LEFT JOIN Operation AS O ON O.`PkOperation` = F.`FKOper` LEFT JOIN LstCodeSousCodes AS LCSC ON LCSC.`PKCodeSousCode` = O.`FKCodeSousCode`" & whereSql & ");"

        ' The INSERT and its SELECT run as one statement on the server.
        G_DBConnection.ExecuteNonQueryDistant(SqlStr & SqlStr2)

        Return NumOper
    End Function

    ''' <summary>
    ''' Opens the in-app mail form or hands the message to PopNewMail. The in-app form is used only
    ''' when the licence grants personalised e-mail and the employee's EmailPersonalise setting is
    ''' true.
    ''' </summary>
    Public Shared Sub OpenEmail(ByVal FKFicheClient As String, ByVal FKPolice As String, ByVal LstAttachment As List(Of String), _
                         ByVal m_user As cEmployee, ByVal SujetText As String, ByVal BodyText As String)

        If g_Licence.HasAccessEmailPersonalise _
            AndAlso m_user.GetDataEmployer("EmailPersonalise") Then

            ' Open mail forms are keyed by client only. When one is already open for this client,
            ' only the attachments are added to it; the subject, body and policy passed here are
            ' not applied.
            If (g_OpenForms.ContainsKey("frmCourriel" & FKFicheClient.ToString)) Then
                Dim CurrentFrm As frmCourriel = CType(g_OpenForms.Item("frmCourriel" & FKFicheClient.ToString), frmCourriel)
                For Each item In LstAttachment
                    CurrentFrm.AjoutAttachement(item)
                Next
                CurrentFrm.Focus()
            Else
                Dim frm As New frmCourriel(m_user, FKFicheClient.ToString, FKPolice.ToString, SujetText, BodyText, LstAttachment, "")
                ' The form is registered under its name plus the client id; the lookup above finds
                ' it only when that name is frmCourriel.
                GS_OpenForm(frm, frm.Name & FKFicheClient.ToString, True)
            End If
        Else
            ' The addressee is the policy's insured (FKAssure), read from Polices, not the client
            ' file itself.
            Dim AssureID As Integer = G_DBConnection.GetDataScalar(String.Format("SELECT FKAssure FROM Polices WHERE FKFicheClient = {0} AND PoliceNum = {1}", FKFicheClient.ToString(), FKPolice.ToString()))
            Dim assure = Client.Find(AssureID, G_DBConnection, m_user.CodeLangueCourrante)
            ' The ID is set explicitly on the object returned by Find before it goes to
            ' PopNewMail.
            assure.ID = AssureID
            PopNewMail(m_user.GetCCEMail(), assure, SujetText, BodyText, "", LstAttachment.ToArray())
        End If

    End Sub

    ''' <summary>
    ''' Releases every client file the employee holds open by resetting FKEmployerOuvertPar to 0;
    ''' FKEmployer is passed ByRef but never changed.
    ''' </summary>
    Public Shared Sub LibereFicheClient(ByRef FKEmployer As Integer)
        Dim sql As String = "UPDATE FicheClient" & vbNewLine &
                            "SET FKEmployerOuvertPar = 0" & vbNewLine &
                            "WHERE FKEmployerOuvertPar = {0};"
        sql = String.Format(sql, FKEmployer)
        G_DBConnection.ExecuteNonQueryDistant(sql)
    End Sub

    ''' <summary>
    ''' Same release for tasks, except that the open-by column is reset to NULL rather than 0: the
    ''' two tables use different markers for "not open".
    ''' </summary>
    Public Shared Sub LibereTaches(ByRef FKEmployer As Integer)
        Dim sql As String = "UPDATE Taches" & vbNewLine &
                            "SET FKEmployerOpenBy = NULL" & vbNewLine &
                            "WHERE FKEmployerOpenBy = {0};"

        sql = String.Format(sql, FKEmployer)
        G_DBConnection.ExecuteNonQueryDistant(sql)
    End Sub

    ''' <summary>
    ''' Parses both strings with the current culture and returns their Decimal sum; an empty or
    ''' non-numeric string throws FormatException. Example: 1200.50 and -300 give 900.50.
    ''' </summary>
    Private Shared Function DoubleAddition(ByVal number As String, ByVal numberTwo As String) As Decimal
        Return Decimal.Parse(number) + Decimal.Parse(numberTwo)
    End Function

    ''' <summary>
    ''' Nothing becomes an empty string. Any other value goes through MySqlHelper.EscapeString,
    ''' which escapes quotes and backslashes but adds no surrounding quotes, so callers place the
    ''' result inside a quoted literal.
    ''' </summary>
    Private Shared Function EchapperSql(ByVal valeur As String) As String
        If valeur Is Nothing Then
            Return String.Empty
        End If
        Return Global.MySql.Data.MySqlClient.MySqlHelper.EscapeString(valeur)
    End Function

    ''' <summary>
    ''' Builds a name=value query string for a new quote from one operation group and its policy,
    ''' client, branch, company and line codes. Values are joined without URL encoding. The result
    ''' is an empty string when numOperation matches no row.
    ''' </summary>
    Public Shared Function CreateNewQuoteLinkToVellatixFromTransaction(ByRef connexion As cConnectDatabase, ByVal numOperation As Integer, ByVal language As e_Langue) As String
        Dim url As String = String.Empty

        ' Rows sharing NumOperation, client and policy are grouped, so premium, tax and fees are
        ' summed over the whole operation group and the earliest DateEffective is kept. The inner
        ' joins drop the operation when its policy, genre, client or branch row is missing.
        Dim dt As DataTable
        'Here we mostly use SUM for compatibility with the original code
        dt = connexion.GetDataTable("SELECT PKClient, SUM(MontantBrut) AS MontantBrut, SUM(MontantTaxe) AS MontantTaxe, SUM(Operation.Honoraire) As Honoraire, MIN(DateEffective) AS DateEffective, Polices.Periode, Polices.FKFicheClient, Polices.NoPolice, Polices.PoliceNum, Clients.Telephone, Clients.Nom, Clients.Prenom, Clients.CodePostal, TRIM(CONCAT(Clients.Ville, ', ', Clients.Province)) AS Ville, Clients.Courriel, TRIM(CONCAT(Clients.Rue, ' ', Clients.App)) AS Adress," & _
                                vbTab & "       Succursales.NomLongFR AS 'SuccName', Cies.Code AS 'CiesCSIO'," & _
                                vbTab & "       FinancierGenre.`Code` AS 'FinancierCode', Genres.CodeCSIO AS 'CSIOGenre'" & _
                                vbTab & "FROM   Operation JOIN Polices ON Polices.FKFicheClient = Operation.FKClient AND Polices.PoliceNum = Operation.FKPolice JOIN Genres ON Polices.FKGenre = Genres.PKGenre" & _
                                vbTab & "       JOIN Clients ON Clients.PKClient = Polices.FKClient" & _
                                vbTab & "       JOIN Succursales ON Polices.FKSuccursales = Succursales.ID" & _
                                vbTab & "       LEFT JOIN CieDetails ON CieDetails.PKCieDetail = Polices.FKCie" & _
                                vbTab & "       LEFT JOIN Cies ON Cies.PKCie = CieDetails.FKCie" & _
                                vbTab & "       LEFT JOIN FinancierGenreGenre ON FinancierGenreGenre.FKGenre = Polices.FKGenre" & _
                                vbTab & "       LEFT JOIN FinancierGenre ON FinancierGenre.PKFinancierGenre = FinancierGenreGenre.FKFinancierGenre WHERE Operation.NumOperation=" & numOperation.ToString() & " GROUP BY NumOperation, Operation.FKClient, Operation.FKPolice", False)

        ' Only the first group is read; there is one group per client and policy sharing this
        ' operation number.
        If dt.Rows.Count > 0 Then
            Dim dr As DataRow = dt.Rows(0)


            ' FD is the total of the Frais rows whose FKOper equals numOperation; IFNULL turns no
            ' rows into 0, so Decimal.Parse always receives a number.
            Dim fraisDivers As Decimal = Decimal.Parse(connexion.GetDataScalar("SELECT IFNULL(SUM(Montant), 0) FROM Frais WHERE FKOper = " & numOperation).ToString)

            Dim GetAgentEmail As DataTable

            ' Clients.Courriel holds e-mail keys pasted into IN (...). When it is set, only an
            ' active main address among those keys qualifies; otherwise any active address of the
            ' client does. The first returned row wins, and no ORDER BY fixes which one that is.
            If Not String.IsNullOrEmpty(dr("Courriel").ToString.Trim) Then
                GetAgentEmail = connexion.GetDataTable("SELECT * FROM eMail WHERE FKClient = " & dr("PKClient").ToString() & " AND PKeMail IN (" & dr("Courriel").ToString & ") AND Actif = 1 AND Main = 1", False)
            Else
                GetAgentEmail = connexion.GetDataTable("SELECT * FROM eMail WHERE FKClient = " & dr("PKClient").ToString() & " AND Actif = 1", False)
            End If
            Dim insuredEmail As String = String.Empty
            If GetAgentEmail.Rows.Count > 0 Then
                insuredEmail = GetAgentEmail.Rows(0)("eMail").ToString()
            End If

            Dim gender As String = String.Empty
            ' CodeCSIO may hold several codes separated by ';'. Empty pieces are dropped and the
            ' first remaining code is sent, so AB;CD sends AB and an empty column sends nothing.
            Dim genderCodeCsio As List(Of String) = dr("CSIOGenre").ToString().Split(New String() {";"}, StringSplitOptions.RemoveEmptyEntries).ToList
            If genderCodeCsio.Any() Then
                gender = genderCodeCsio(0)
            End If

            ' Dots are stripped from both names.
            Dim FirstName As String = dr("Prenom").ToString.Replace(".", String.Empty)
            Dim LastName As String = dr("Nom").ToString.Replace(".", String.Empty)

            ' When the last name is blank, the first name moves into it: Prenom J. with an empty
            ' Nom sends lastName=J and an empty firstName.
            If LastName.Trim() = String.Empty Then
                LastName = FirstName
                FirstName = String.Empty
            End If

            ' Spaces are removed from the postal code (A1B 2C3 becomes A1B2C3). Amounts use two
            ' decimals. The tracking number is C, the client key, P, the policy number (for
            ' example C120P3). honoraires adds the operation's fees to its FD, and the same
            ' address is sent as both email and courrielassure.
            url = "lastName=" & LastName & _
            "&firstName=" & FirstName & _
            "&address=" & dr("Adress").ToString() & _
            "&city=" & dr("Ville").ToString() & _
            "&postalCode=" & String.Join(String.Empty, dr("CodePostal").ToString().Split(New String() {" "}, StringSplitOptions.None)) & _
            "&effective=" & Date.Parse(dr("DateEffective").ToString()).ToString("yyyy-MM-dd") & _
            "&term=" & dr("Periode").ToString() & _
            "&lob=" & dr("FinancierCode").ToString() & _
            "&premium=" & Decimal.Parse(dr("MontantBrut").ToString()).ToString("0.00") & _
            "&taxes=" & Decimal.Parse(dr("MontantTaxe").ToString()).ToString("0.00") & _
            "&trackingnumber=C" & dr("FKFicheClient").ToString() & "P" & dr("PoliceNum").ToString() & _
            "&language=" & IIf(language = e_Langue.Français, "FRENCH", "ENGLISH").ToString() & _
            "&phone=" & dr("Telephone").ToString() & _
            "&brokerage=" & dr("SuccName").ToString() & _
            "&csio=" & dr("CiesCSIO").ToString() & _
            "&policeNumber=" & dr("NoPolice").ToString() & _
            "&honoraires=" & (Decimal.Parse(dr("Honoraire").ToString()) + fraisDivers).ToString("0.00") & _
            "&email=" & insuredEmail & _
            "&gender=" & gender & _
            "&courrielassure=" & insuredEmail

        End If

        Return url
    End Function

    ''' <summary>
    ''' Same query string, built from the policy itself instead of one operation. Premium comes from
    ''' PrimeTotal, taxes from Taxe, and honoraires from SoldeHon plus every Frais row of the
    ''' policy. No last-name fallback is applied, and address joins street, apartment, city, postal
    ''' code and province with spaces. The result is an empty string when the policy is not found.
    ''' </summary>
    Public Shared Function CreateNewQuoteLinkToVellatixFromPolice(ByRef connexion As cConnectDatabase, ByVal ficheClientID As Integer, ByVal policeNum As Integer, ByVal language As e_Langue) As String
        Dim url As String = String.Empty

        Dim dt As DataTable
        dt = connexion.GetDataTable("SELECT *, CONCAT(Clients.Rue, ' ', Clients.App, ' ', Clients.Ville, ' ', Clients.CodePostal, ' ', Clients.Province) AS Adress," & _
                                vbTab & "       Succursales.NomLongFR AS 'SuccName', Cies.Code AS 'CiesCSIO'," & _
                                vbTab & "       FinancierGenre.`Code` AS 'FinancierCode', Genres.CodeCSIO AS 'CSIOGenre'" & _
                                vbTab & "FROM   Polices" & _
                                vbTab & "       JOIN Genres ON Polices.FKGenre = Genres.PKGenre" & _
                                vbTab & "       JOIN Clients ON Clients.PKClient = Polices.FKClient" & _
                                vbTab & "       JOIN Succursales ON Polices.FKSuccursales = Succursales.ID" & _
                                vbTab & "       LEFT JOIN CieDetails ON CieDetails.PKCieDetail = Polices.FKCie" & _
                                vbTab & "       LEFT JOIN Cies ON Cies.PKCie = CieDetails.FKCie" & _
                                vbTab & "       LEFT JOIN FinancierGenreGenre ON FinancierGenreGenre.FKGenre = Polices.FKGenre" & _
                                vbTab & "       LEFT JOIN FinancierGenre ON FinancierGenre.PKFinancierGenre = FinancierGenreGenre.FKFinancierGenre WHERE Polices.FKFicheClient = " & ficheClientID & " AND PoliceNum = " & policeNum, False)
        If dt.Rows.Count > 0 Then
            Dim dr As DataRow = dt.Rows(0)

            ' Unlike the operation-based variant, FD here sums every Frais row of the policy,
            ' whatever operation it belongs to.
            Dim fraisDivers As Decimal = Decimal.Parse(connexion.GetDataScalar("SELECT IFNULL(SUM(Montant), 0) FROM Frais WHERE FKFicheClient = " & ficheClientID & " AND FKPolice = " & policeNum).ToString)

            Dim GetAgentEmail As DataTable
            If Not String.IsNullOrEmpty(dr("Courriel").ToString.Trim) Then
                GetAgentEmail = connexion.GetDataTable("SELECT * FROM eMail WHERE FKClient = " & dr("PKClient").ToString() & " AND PKeMail IN (" & dr("Courriel").ToString & ") AND Actif = 1 AND Main = 1", False)
            Else
                GetAgentEmail = connexion.GetDataTable("SELECT * FROM eMail WHERE FKClient = " & dr("PKClient").ToString() & " AND Actif = 1", False)
            End If
            Dim insuredEmail As String = String.Empty
            If GetAgentEmail.Rows.Count > 0 Then
                insuredEmail = GetAgentEmail.Rows(0)("eMail").ToString()
            End If

            Dim gender As String = String.Empty
            Dim genderCodeCsio As List(Of String) = dr("CSIOGenre").ToString().Split(New String() {";"}, StringSplitOptions.RemoveEmptyEntries).ToList
            If genderCodeCsio.Any() Then
                gender = genderCodeCsio(0)
            End If

            url = "lastName=" & dr("Nom").ToString.Replace(".", String.Empty) & _
                    "&firstName=" & dr("Prenom").ToString.Replace(".", String.Empty) & _
                    "&address=" & dr("Adress").ToString() & _
                    "&city=" & dr("Ville").ToString() & _
                    "&postalCode=" & String.Join(String.Empty, dr("CodePostal").ToString().Split(New String() {" "}, StringSplitOptions.None)) & _
                    "&effective=" & Date.Parse(dr("DateEffective").ToString()).ToString("yyyy-MM-dd") & _
                    "&term=" & dr("Periode").ToString() & _
                    "&lob=" & dr("FinancierCode").ToString() & _
                    "&premium=" & Decimal.Parse(dr("PrimeTotal").ToString()).ToString("0.00") & _
                    "&taxes=" & Decimal.Parse(dr("Taxe").ToString()).ToString("0.00") & _
                    "&trackingnumber=C" & dr("FKFicheClient").ToString() & "P" & dr("PoliceNum").ToString() & _
                    "&language=" & IIf(language = e_Langue.Français, "FRENCH", "ENGLISH").ToString() & _
                    "&phone=" & dr("Telephone").ToString() & _
                    "&brokerage=" & dr("SuccName").ToString() & _
                    "&csio=" & dr("CiesCSIO").ToString() & _
                    "&policeNumber=" & dr("NoPolice").ToString() & _
                    "&honoraires=" & (Decimal.Parse(dr("SoldeHon").ToString()) + fraisDivers).ToString("0.00") & _
                    "&email=" & insuredEmail & _
                    "&gender=" & gender & _
                    "&courrielassure=" & insuredEmail
        End If
        Return url
    End Function

    Public Shared Function CreateConsultLinkToVellatix(ByRef connexion As cConnectDatabase, ByVal ficheClientID As Integer, ByVal policeNum As Integer, ByVal language As e_Langue) As String
        Dim url As String = String.Empty
        Return url
    End Function

    ''' <summary>
    ''' Tells whether another operation on the same policy, whose code-subcode has ChangeState &gt;
    ''' 0 or GroupFacture, is dated at or after the given operation. Code A rows are compared by
    ''' DateEff and the others by DateOp, on both sides. Reversed A rows, sub-code Y, and rows
    ''' sharing the given NumOperation or key are ignored. An unknown operationID empties the
    ''' self-join, so the answer is False.
    ''' </summary>
    Public Shared Function HasFutureChangingState(ByRef connexion As cConnectDatabase, ByVal ficheClient As Integer, ByVal police As Integer, ByVal operationID As Integer) As Boolean
        Dim sql As String = "SELECT COUNT(*)" & vbNewLine &
                            "FROM Operation AS O" & vbNewLine &
                            "JOIN LstCodeSousCodes AS LCSC" & vbNewLine &
                            "  ON LCSC.PKCodeSousCode = O.FKCodeSousCode" & vbNewLine &
                            "JOIN Operation AS O1" & vbNewLine &
                            "  ON O1.PkOperation = {0}" & vbNewLine &
                            "WHERE (LCSC.`ChangeState` > 0 OR LCSC.GroupFacture)" & vbNewLine &
                            "  AND O.FKClient = {1}" & vbNewLine &
                            "  AND O.FkPolice = {2}" & vbNewLine &
                            "  AND IF(O.`Code` = 'A', O.DateEff, O.DateOp) >= IF(O1.`Code` = 'A', O1.DateEff, O1.DateOp)" & vbNewLine &
                            "  AND IF(O.`Code` = 'A', NOT O.Renverse, TRUE)" & vbNewLine &
                            "  AND O.SousCode <> 'Y'" & vbNewLine &
                            "  AND O.NumOperation <> O1.NumOperation" & vbNewLine &
                            "  AND O.PkOperation <> O1.PkOperation;"

        sql = String.Format(sql, operationID, ficheClient, police)

        ' True as soon as one qualifying operation exists; the count is read through the
        ' module-level G_DBConnection.
        Return mDeltek.EvrorenCInt(mDeltek.G_DBConnection.GetDataScalar(sql, 0), 0) > 0
    End Function

    ''' <summary>
    ''' Records a non-renewal: inserts one code X, sub-code A-Z operation without amounts, effective
    ''' on the policy's DateEcheance, numbers it, and sets the policy status to 2. It returns True
    ''' whenever it finishes; failures surface as exceptions.
    ''' </summary>
    Public Shared Function AnnulNonRequis(ByVal raisonCode As String,
                                          ByVal raisonDescription As String,
                                          ByRef FKFicheClient As Integer,
                                          ByRef FKPolice As Integer,
                                          ByRef UserID As Integer) As Boolean

        Dim sql As String = "SELECT  FKSuccursales, " & vbNewLine _
            & "FKClasse, " & vbNewLine _
            & "FKCie, " & vbNewLine _
            & "Periode," & vbNewLine _
            & "FKGenre," & vbNewLine _
            & "FKFinancier," & vbNewLine _
            & "FKModule," & vbNewLine _
            & "FKMode," & vbNewLine _
            & "NoPolice," & vbNewLine _
            & "DateEcheance," & vbNewLine _
            & "Periode," & vbNewLine _
            & "FKEmployer" & vbNewLine _
            & "FROM Polices " & vbNewLine _
            & "WHERE FKFicheClient = {0}" & vbNewLine _
            & "  AND PoliceNum = {1}"

        sql = String.Format(sql, FKFicheClient.ToString(), FKPolice.ToString())

        Dim DataTable As cEvrorenDataTable = G_DBConnection.GetDataTable(sql, False)

        Dim DateOp As Date = G_DBConnection.GetCurrentDateTime()

        ' DataTable(0) assumes the policy exists, and DateEcheance must be non-null to convert to
        ' Date.
        Dim DateEcheancePolice As Date = DataTable(0)("DateEcheance")
        ' DatePeriode is the later of now and the expiry, so an already expired policy is booked
        ' in the current period.
        Dim DatePeriode As Date = IIf(DateOp > DateEcheancePolice, DateOp, DateEcheancePolice)

        Dim dictioOper As New Dictionary(Of String, String)

        dictioOper.Add("FKSuccursale", DataTable(0)("FKSuccursales").ToString())
        ' FKCabinet is written as 1 rather than taken from the policy.
        dictioOper.Add("FKCabinet", "1")
        dictioOper.Add("FKClient", FKFicheClient.ToString())
        dictioOper.Add("FKClasse", DataTable(0)("FKClasse").ToString())
        dictioOper.Add("FKCie", DataTable(0)("FKCie").ToString())

        dictioOper.Add("Tax", G_DBConnection.GetDataScalar(String.Format("SELECT Tax From CieDetails WHERE PKCieDetail = {0};", DataTable(0)("FKCie").ToString()), "Cabinet").ToString())

        dictioOper.Add("FKGenre", DataTable(0)("FKGenre").ToString())
        dictioOper.Add("FkPolice", FKPolice.ToString())
        dictioOper.Add("FKFinancier", DataTable(0)("FKFinancier").ToString())
        dictioOper.Add("FKCodeSousCode", "44")
        dictioOper.Add("Periode", DataTable(0)("Periode").ToString())
        dictioOper.Add("FKModule", DataTable(0)("FKModule").ToString())
        ' TypePol is A when FKMode is 1 and D for any other mode.
        dictioOper.Add("TypePol", IIf(CInt(DataTable(0)("FKMode")) = 1, "A", "D").ToString())
        dictioOper.Add("NoIARD", DataTable(0)("NoPolice").ToString())
        dictioOper.Add("DateOp", DateOp.ToMysqlDateTimeString())
        dictioOper.Add("DateEff", DateEcheancePolice.ToMysqlDateTimeString())
        dictioOper.Add("DatePeriode", DatePeriode.ToMysqlDateTimeString())
        dictioOper.Add("Code", "X")
        dictioOper.Add("SousCode", "A-Z")
        dictioOper.Add("PkProducteur", DataTable(0)("FKEmployer").ToString())
        dictioOper.Add("PKUser", UserID.ToString())
        dictioOper.Add("RaisonCode", raisonCode)
        dictioOper.Add("RaisonDesc", raisonDescription)
        G_DBConnection.Insert("Operation", dictioOper)

        ' Stamps every Operation row whose NumOperation is still NULL with its own key. This
        ' numbers the row just inserted, along with any other unnumbered row at that moment.
        sql = "UPDATE Operation SET NumOperation = PkOperation WHERE NumOperation IS NULL;"
        G_DBConnection.ExecuteNonQueryDistant(sql)

        ' Status 2 is the same value AnnulationEnPlein writes.
        sql = "UPDATE Polices SET FKStatusPolice = 2 WHERE FKFicheClient = " & FKFicheClient & " AND PoliceNum = " & FKPolice
        G_DBConnection.ExecuteNonQueryDistant(sql)

        Return True

    End Function

    ''' <summary>
    ''' Returns the policy status saved in FKStatusPolicePrevious on the operation, but only while
    ''' that status is still Active in lstStatusPolice. An unknown operation, a NULL previous status
    ''' or an inactive status each give Nothing, an empty Integer?.
    ''' </summary>
    Public Shared Function GetPassCode(ByRef connexion As cConnectDatabase, ByVal operationID As Integer) As Integer?
        Dim sql As String = "SELECT FKStatusPolicePrevious FROM Operation WHERE FKStatusPolicePrevious IS NOT NULL AND PkOperation = " & operationID.ToString()

        Dim dt As DataTable = connexion.GetDataTable(sql, False)
        If (dt.Rows.Count > 0) Then
            Dim checkActive As String = "SELECT COUNT(*) FROM lstStatusPolice WHERE Active AND PKStatusPolice = " & dt(0)("FKStatusPolicePrevious").ToString()
            Dim stillActive As Integer = Integer.Parse(connexion.GetDataScalar(checkActive).ToString())
            If stillActive > 0 Then
                Return Integer.Parse(dt(0)("FKStatusPolicePrevious").ToString())
            Else
                Return Nothing
            End If
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Posts one financing transfer detail as an operation on the policy, then moves the policy
    ''' balances by the same amounts. Both reads are disposed by the Using blocks. It throws
    ''' AucunePoliceTrouveException when the policy is missing and InvalidParameterException when
    ''' the transfer detail is missing, and otherwise returns the new operation key.
    ''' </summary>
    Public Shared Function ApplyFinancementOperation(ByRef user As cEmployee, ByVal policeNum As Integer, ByVal fkFicheClient As Integer, ByVal pKFinancementTransfertDetails As Integer) As Integer?
        Using financementTransactionDetailsTable As cEvrorenDataTable = mDeltek.G_DBConnection.GetDataTable("SELECT * FROM FinancementTransfertDetails " & _
                                                                                                            "JOIN FinancementTransfert ON FinancementTransfertDetails.FKFinancementTransfert = FinancementTransfert.PKFinancementTransfert " & _
                                                                                                            "JOIN Financiers ON FinancementTransfert.FKFinancier = Financiers.PKFinancier " & _
                                                                                                            "WHERE PKFinancementTransfertDetails = " & pKFinancementTransfertDetails.ToString(), False)
            Using policeDataTable As cEvrorenDataTable = mDeltek.G_DBConnection.GetDataTable("SELECT * FROM Polices JOIN LstMode ON Polices.FKMode = LstMode.PKMode WHERE PoliceNum = " & policeNum.ToString() & " AND FKFicheClient = " & fkFicheClient.ToString(), False)
                If policeDataTable.Rows.Count > 0 Then
                    If financementTransactionDetailsTable.Rows.Count > 0 Then
                        Dim financementTransactionDetailsRow As DataRow = financementTransactionDetailsTable.Rows(0)
                        Dim policeRow As DataRow = policeDataTable.Rows(0)
                        ' Each amount is parsed with only AllowDecimalPoint, so a leading minus
                        ' sign or a thousands separator in the stored text throws FormatException.
                        ' The value is then negated: Prime 250.00 becomes -250.00. The same
                        ' negated values go to the new operation and to SoldeAjustement, which
                        ' keeps them equal.
                        Dim montantDollar As Decimal = Decimal.MinusOne * Decimal.Parse(financementTransactionDetailsRow("Prime").ToString(), System.Globalization.NumberStyles.AllowDecimalPoint)
                        Dim nonTaxable As Decimal = Decimal.MinusOne * Decimal.Parse(financementTransactionDetailsRow("NonTaxable").ToString(), System.Globalization.NumberStyles.AllowDecimalPoint)
                        Dim montantTaxe As Decimal = Decimal.MinusOne * Decimal.Parse(financementTransactionDetailsRow("Taxe").ToString(), System.Globalization.NumberStyles.AllowDecimalPoint)
                        Dim honoraire As Decimal = Decimal.MinusOne * Decimal.Parse(financementTransactionDetailsRow("Honoraire").ToString(), System.Globalization.NumberStyles.AllowDecimalPoint)
                        Dim fraisDivers As Decimal = Decimal.MinusOne * Decimal.Parse(financementTransactionDetailsRow("Frais").ToString(), System.Globalization.NumberStyles.AllowDecimalPoint)
                        ' The operation takes its identity from the policy row (with 1 passed as
                        ' the ItemDefault fallback), codes E and F, the detail's dates, and a
                        ' reference made of the financier ShortCode and the transaction number.
                        Dim newOperationID As Integer = Operation.FinancierCreate(user,
                                                                                              pKFinancementTransfertDetails,
                                                                                              policeRow.ItemDefault("FKCabinet", 1),
                                                                                              policeRow.ItemDefault("FKSuccursales", 1),
                                                                                              policeRow.ItemDefault("FKFicheClient", 1),
                                                                                              policeRow.ItemDefault("PoliceNum", 1),
                                                                                              policeRow.ItemDefault("FKModule", 1),
                                                                                              policeRow("NoPolice").ToString(),
                                                                                              policeRow("CodeEN").ToString(),
                                                                                              financementTransactionDetailsRow.ItemDefault("DateOperation", Date.Now),
                                                                                              financementTransactionDetailsRow.ItemDefault("DateEffective", Date.Now),
                                                                                              policeRow.ItemDefault("FKGenre", 1),
                                                                                              policeRow.ItemDefault("FKClasse", 1),
                                                                                              "E",
                                                                                              "F",
                                                                                              policeRow.ItemDefault("FKEmployer", 1),
                                                                                              policeRow.ItemDefault("FKCie", 1),
                                                                                              montantDollar,
                                                                                              nonTaxable,
                                                                                              montantTaxe,
                                                                                              honoraire,
                                                                                              fraisDivers,
                                                                                              financementTransactionDetailsRow("ShortCode").ToString() & " " & financementTransactionDetailsRow("NoTransaction").ToString())
                        ' Balances move only after the operation insert has returned.
                        SoldeAjustement(policeNum, fkFicheClient, montantDollar, nonTaxable, montantTaxe, honoraire, fraisDivers)
                        Return newOperationID
                    Else
                        Throw New InvalidParameterException("Too much FinancementTransactionFound")
                    End If
                Else
                    Throw New AucunePoliceTrouveException("No police found")
                End If
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Adds each signed amount to its balance and the sum of all five to Solde, non-taxable
    ''' included. Example: Solde 500 with premium -250, non-taxable -50, tax -22.50, fees -10 and FD
    ''' 0 becomes 167.50. Nothing happens when the policy row is missing.
    ''' </summary>
    Private Shared Sub SoldeAjustement(ByVal policeNum As Integer, fkFicheClient As Integer, montant As Decimal, nonTaxable As Decimal, montantTaxe As Decimal, honoraire As Decimal, fraisDivers As Decimal)
        Using pliceSolde As cEvrorenDataTable = mDeltek.G_DBConnection.GetDataTable("SELECT Solde, SoldeTax, SoldeHon, SoldePrime, SoldeNonTax, SoldeFraisDivers FROM Polices WHERE PoliceNum = " & policeNum.ToString() & " AND FKFicheClient = " & fkFicheClient.ToString(), False)
            If pliceSolde.Rows.Count > 0 Then
                Dim currentRow As DataRow = pliceSolde.Rows(0)
                Dim dictioSolde As New Dictionary(Of String, String)
                dictioSolde.Add("SoldeTax", (currentRow.ItemDefault("SoldeTax", Decimal.Zero) + montantTaxe).ToString)
                dictioSolde.Add("SoldeHon", (currentRow.ItemDefault("SoldeHon", Decimal.Zero) + honoraire).ToString)
                dictioSolde.Add("SoldePrime", (currentRow.ItemDefault("SoldePrime", Decimal.Zero) + montant).ToString)
                dictioSolde.Add("SoldeNonTax", (currentRow.ItemDefault("SoldeNonTax", Decimal.Zero) + nonTaxable).ToString)
                dictioSolde.Add("SoldeFraisDivers", (currentRow.ItemDefault("SoldeFraisDivers", Decimal.Zero) + fraisDivers).ToString)
                dictioSolde.Add("Solde", (currentRow.ItemDefault("Solde", Decimal.Zero) + montantTaxe + honoraire + montant + nonTaxable + fraisDivers).ToString)
                G_DBConnection.Update("Polices", dictioSolde, "PoliceNum = " & policeNum.ToString() & " AND FKFicheClient = " & fkFicheClient.ToString(), False)
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Writes Groupe = 0 on the policy; both keys are text pasted into the WHERE clause, so they
    ''' must be numeric strings.
    ''' </summary>
    Public Shared Sub DefaireSouscription(noPolice As String, noFicheClient As String, connexion As cConnectDatabase)
        Dim SouscriptionDict As New Dictionary(Of String, String)
        SouscriptionDict.Add("Groupe", "0")
        connexion.Update("Polices", SouscriptionDict, "FKFicheClient = " & noFicheClient & " AND PoliceNum = " & noPolice, False)
    End Sub

    ''' <summary>
    ''' Spreads unreversed ACP rows from the database over the operations listed in OperTable.
    ''' OperTable must be non-empty and belong to one client and one Groupe; when that Groupe is 0,
    ''' it must also belong to one policy. Otherwise the result is False and nothing is written.
    ''' Rows fetched here go to EncaisserAcompte as the acompte, and OperTable rows go as the
    ''' operation.
    ''' </summary>
    Public Shared Function DistributeAccompt(ByRef m_user As cEmployee, ByRef OperTable As cEvrorenDataTable) As Boolean

        'Validation 
        'On valide si on n'est pas en train de acompter 2 ou 3 police et/ou client different.

        Dim IsValid As Boolean = True

        ' ToTable with distinct = True yields one row per distinct value, so the counts below are
        ' the numbers of different clients, policies and groups.
        Dim distinctClient As DataTable = OperTable.DefaultView.ToTable(True, "FKClient")
        Dim distinctPolice As DataTable = OperTable.DefaultView.ToTable(True, "FkPolice")
        Dim distinctGroup As DataTable = OperTable.DefaultView.ToTable(True, "Groupe")

        Dim nbDifferentClient As Integer = distinctClient.Rows.Count
        Dim nbDifferentPolice As Integer = distinctPolice.Rows.Count
        Dim nbDifferentGroup As Integer = distinctGroup.Rows.Count

        ' Rows(0) throws on an empty OperTable.
        Dim firstgroup As String = distinctGroup.Rows(0)("Groupe").ToString()

        Dim rowPolice As DataRow

        Dim currentFicheClient As String = distinctClient.Rows(0)("FKClient").ToString()
        'plusieurs client
        Dim clientLimit As String = String.Empty

        Dim clientTemplate As String = " (FKClient = {0} AND FkPolice = {1}) "

        ' Example: two policies of group 5 pass; the same two policies in group 0 fail, as do rows
        ' from two clients or from two groups.
        If ((nbDifferentClient > 1) Or (nbDifferentGroup > 1) Or ((nbDifferentGroup = 1) And (nbDifferentPolice > 1) And (firstgroup = "0"))) Then

            IsValid = False

        Else
            'Create WHere With Policy
            For Each rowPolice In distinctPolice.Rows
                If clientLimit = String.Empty Then
                    ' The first policy opens WHERE `Code` = 'ACP' AND Renverse = 0 AND ( and each
                    ' further one appends OR (FKClient = c AND FkPolice = p); the closing
                    ' parenthesis is added after the loop.
                    clientLimit = "WHERE `Code` = 'ACP' AND Renverse = 0 AND (" & String.Format(clientTemplate, currentFicheClient, rowPolice("FkPolice").ToString())
                Else
                    clientLimit &= "OR " & String.Format(clientTemplate, currentFicheClient, rowPolice("FkPolice").ToString())
                End If
            Next

        End If

        clientLimit &= ")"

        If IsValid Then
            'Validation et desordre
            Dim SqlStrC As String = "SELECT * FROM Operation AS O JOIN (" & _
                "SELECT PkOperation, NumOperation, COUNT(*) AS nbr, MAX(FKCodeSousCode) as maxCodeSousCode " & _
                "FROM Operation {0} GROUP BY NumOperation HAVING maxCodeSousCode < 238) AS OO ON OO.NumOperation = O.NumOperation {0};"

            Dim NbRowOper As Integer
            Dim compteurOper As Integer = 0
            'Rowacompte
            Dim compteurAcomp As Integer = 0

            ' SqlStrC groups the matching ACP rows by NumOperation and keeps groups whose highest
            ' FKCodeSousCode is below 238. generateOperNFrais adds a 238 row under the acompte's
            ' NumOperation when it consumes one, so that acompte drops out of later runs. {0}
            ' appears twice so the outer rows obey the same filter.
            Dim TableOper As cEvrorenDataTable = G_DBConnection.GetDataTable(String.Format(SqlStrC, clientLimit), False)
            NbRowOper = TableOper.Rows.Count()
            Dim NBRowAcomp As Integer = OperTable.Rows.Count()

            'Update acompte
            UpdateAcomptePolice(TableOper(compteurOper))

            ' This is a two-cursor walk: compteurOper indexes the fetched acompte rows and
            ' compteurAcomp the OperTable rows. soldeAcompte (both used up) advances both cursors.
            ' transaction (the operation still owes) moves to the next acompte. MultipleAcompte
            ' (the acompte has money left) moves to the next operation, and the same acompte row,
            ' with MontantBrut reduced in memory, is paired again.
            While ((compteurOper < NbRowOper) And (compteurAcomp < NBRowAcomp))

                Select Case EncaisserAcompte(m_user, TableOper(compteurOper), OperTable(compteurAcomp))
                    Case e_acompte.soldeAcompte
                        compteurOper += 1
                        compteurAcomp += 1
                        UpdateAcomptePolice(TableOper(compteurOper))
                    Case e_acompte.transaction
                        compteurOper += 1
                        UpdateAcomptePolice(TableOper(compteurOper))
                    Case e_acompte.MultipleAcompte
                        compteurAcomp += 1
                End Select

            End While
            ' Acomptes still left once every operation is paid are posted in full as fees by
            ' DistributeOverAcompte.
            While (compteurOper < NbRowOper)

                DistributeOverAcompte(TableOper(compteurOper), m_user)
                compteurOper += 1
                UpdateAcomptePolice(TableOper(compteurOper))
            End While
        End If
        Return IsValid
    End Function

    ''' <summary>
    ''' Applies every unreversed ACP row of one policy against the policy's outstanding amounts,
    ''' taken as the sums of all its non-ACP operations. The six running totals are passed ByRef, so
    ''' each acompte sees only what the earlier ones left. The policy's last operation, found by
    ''' GetLastAsString, serves as the template for the payment operations.
    ''' </summary>
    Public Shared Sub DistributeAllAcompt(ByRef user As cEmployee, ByRef FKFicheClient As Integer, ByRef FKPolice As Integer)

        'Validation et desordre
        Dim clientLimit As String = "WHERE `Code` = 'ACP' AND Renverse = 0 AND FKClient = " & FKFicheClient & " AND FkPolice = " & FKPolice
        Dim SqlStrC As String = "SELECT * FROM Operation AS O JOIN (" & _
            "SELECT PkOperation, NumOperation, COUNT(*) AS nbr, MAX(FKCodeSousCode) as maxCodeSousCode " & _
            "FROM Operation {0} GROUP BY NumOperation HAVING maxCodeSousCode < 238) AS OO ON OO.NumOperation = O.NumOperation {0};"
        Dim rowOper As DataRow

        Dim TableOper As cEvrorenDataTable = G_DBConnection.GetDataTable(String.Format(SqlStrC, clientLimit), False)

        'Column d'acompte 
        Dim SoldePrime As Decimal
        Dim SoldeTaxe As Decimal
        Dim SoldeNonTax As Decimal
        Dim SoldeHon1 As Decimal
        Dim SoldeHon2 As Decimal
        Dim SoldeFD As Decimal

        Dim rowPol As DataRow 'GetTotalSolder

        Dim DistinctFK As String

        'calculator column solde for distrubtion
        rowPol = G_DBConnection.GetDataTable("SELECT SUM(MontantBrut) AS `SoldePrime`,SUM(NonTaxable) AS `SoldeNonTax`,SUM(MontantTaxe) AS `SoldeTax`,SUM(Hon1Montant) AS `SoldeHon1`,SUM(Hon2Montant) AS `SoldeHon2`," & _
                                       "SUM(FDMontant) AS `SoldeFraisDivers` FROM Operation WHERE `Code` <> 'ACP' AND FkPolice = " & FKPolice & " AND FKClient = " & FKFicheClient, False).Rows(0)

        ' SUM ignores NULL amounts; when the policy has no non-ACP operation the sums are NULL and
        ' go to the decimal converter as such.
        SoldePrime = EvrorenCDec(rowPol("SoldePrime"))
        SoldeTaxe = EvrorenCDec(rowPol("SoldeTax"))
        SoldeNonTax = EvrorenCDec(rowPol("SoldeNonTax"))
        SoldeHon1 = EvrorenCDec(rowPol("SoldeHon1"))
        SoldeHon2 = EvrorenCDec(rowPol("SoldeHon2"))
        SoldeFD = EvrorenCDec(rowPol("SoldeFraisDivers"))

        DistinctFK = cFunctions.GetLastAsString("PkOperation", FKFicheClient, FKPolice, Date.MinValue)
        ' Rows(0) assumes the key returned above matches an operation.
        rowOper = G_DBConnection.GetDataTable("SELECT * FROM Operation WHERE PkOperation = " & DistinctFK, False).Rows(0)

        ' Acomptes are applied in the order the query returns them.
        For Each rowAcompte As DataRow In TableOper.Rows

            'Faire les transaction dans operation et frais
            EncaissementOperAllAcompte(user, rowAcompte, rowOper, SoldePrime, SoldeTaxe, SoldeNonTax, SoldeHon1, SoldeHon2, SoldeFD)

        Next

    End Sub

    ''' <summary>
    ''' Consumes one acompte against the running policy totals in the order FD, then fees, then
    ''' premium and tax. It inserts the payment operation and the acompte reversal through
    ''' generateOperNFrais and subtracts the applied parts from the policy balances. Because the
    ''' totals are ByRef, what this acompte pays is gone for the next call.
    ''' </summary>
    Private Shared Sub EncaissementOperAllAcompte(ByRef user As cEmployee, ByRef rowAcompte As DataRow, ByRef RowOper As DataRow, ByRef SoldePrime As Decimal, ByRef SoldeTaxe As Decimal,
                                                           ByRef SoldeNonTax As Decimal, ByRef SoldeHon1 As Decimal, ByRef SoldeHon2 As Decimal, ByRef SoldeFD As Decimal)

        'Variable
        Dim NeedToBeSolde As Decimal

        'Montant de l'acompte 
        Dim montantTotalACP As Decimal = EvrorenCDec(rowAcompte("MontantBrut")) * -1

        'Liste des differente position
        Dim distributionFD As Decimal = 0
        Dim distributionHon As Decimal = 0
        Dim distributionHon1 As Decimal = 0
        Dim distributionHon2 As Decimal = 0
        Dim distributionPrime As Decimal = 0
        Dim distributionTaxe As Decimal = 0
        Dim distributionNonTax As Decimal = 0

        Dim SoldeANouvPol As Decimal

        'Distribution dans l'ordre + Hon2
        While (montantTotalACP > 0)

            'Frais Divers
            If SoldeFD > 0 Then
                ' Example: acompte 300 and SoldeFD 40 give distributionFD 40, leave 260, and set
                ' SoldeFD to 0. With SoldeFD 500 instead, all 300 go to FD and 200 remain owed.
                If (montantTotalACP > SoldeFD) Then
                    distributionFD = SoldeFD
                    montantTotalACP -= SoldeFD
                    SoldeFD = 0
                Else
                    distributionFD = montantTotalACP
                    SoldeFD -= montantTotalACP
                    montantTotalACP = 0
                End If
            Else
                'Honoraire 

                If (SoldeHon1 + SoldeHon2) > 0 Then
                    ' Separation des hon
                    cFunctions.seperateHon(montantTotalACP, SoldeHon1, SoldeHon2, distributionHon1, distributionHon2)
                    ' distributionHon is the sum of the two parts returned by seperateHon.
                    distributionHon = distributionHon1 + distributionHon2
                Else
                    ' Solde de prime et taxe dans cette classe. 
                    DistributePrime(montantTotalACP, SoldePrime, SoldeTaxe, SoldeNonTax, distributionPrime, distributionTaxe, distributionNonTax)

                End If

            End If

        End While

        ' Splits the premium share into what the policy owes and the excess. SoldePrime 500 with
        ' distributionPrime 600 gives amountNeedToPay 500 and amountPayed 100. A negative
        ' SoldePrime makes the whole share excess, and a SoldePrime larger than the share takes
        ' all of it.
        Dim amountNeedToPay, amountPayed As Decimal

        amountPayed = 0

        'Calculation the montant de neeToBeSolder
        If SoldePrime > distributionPrime Then
            amountNeedToPay = distributionPrime
        ElseIf (SoldePrime < 0) Then
            amountNeedToPay = 0
            amountPayed = distributionPrime
        Else
            amountNeedToPay = SoldePrime
            amountPayed = distributionPrime - SoldePrime
        End If

        'Faire un Add dans operation :
        '    1) Prime
        '    2) GenererLes frais
        generateOperNFrais(user, rowAcompte, RowOper, rowAcompte("NumOperation"), rowAcompte("DateEff"), rowAcompte("Reference").ToString(), EvrorenCDec(rowAcompte("MontantBrut")), -amountNeedToPay, -distributionTaxe, -distributionNonTax, -distributionHon, -distributionHon1, -distributionHon2, -distributionFD)

        'Solde a Ajouter
        SoldeANouvPol = distributionHon + distributionFD + amountNeedToPay + distributionTaxe

        'NeedtoBeSolder
        NeedToBeSolde = montantTotalACP - amountPayed

        'Update la police 
        UpdatePolice(RowOper("FKClient"), RowOper("FkPolice"), SoldeANouvPol, amountNeedToPay, distributionTaxe, distributionNonTax, distributionHon, distributionHon1, distributionHon2, distributionFD)
        '    2) Done (in genererOpernFrais  )

    End Sub


    ''' <summary>
    ''' Applies one acompte to one operation row: fees first, then FD, then premium and tax, an
    ''' order that differs from EncaissementOperAllAcompte, which starts with FD. It inserts the
    ''' payment through generateOperNFrais and moves the policy balances and the invoice's Acompte.
    ''' It then reports which side is used up and changes the in-memory row of the side with
    ''' something left, so DistributeAccompt can pair it again.
    ''' </summary>
    Private Shared Function EncaisserAcompte(ByRef m_user As cEmployee, ByRef rowAcompte As DataRow, ByRef rowOper As DataRow) As e_acompte

        'Variable
        Dim NeedToBeSolde As Decimal

        'Montant a ajouter au solde de la police 
        Dim SoldeANouvPol As Decimal

        'Montant de l'acompte 
        Dim montantTotalACP As Decimal = EvrorenCDec(rowAcompte("MontantBrut")) * -1
        ' The operation total is premium + tax + fees + FD; it is compared with the acompte at the
        ' end to choose the outcome.
        Dim montantTotalTaxable As Decimal = EvrorenCDec(rowOper("MontantBrut")) + EvrorenCDec(rowOper("MontantTaxe")) + EvrorenCDec(rowOper("Honoraire")) + EvrorenCDec(rowOper("FDMontant"))

        'Liste des differente position
        Dim distributionHon As Decimal = 0
        Dim distributionHon1 As Decimal = 0
        Dim distributionHon2 As Decimal = 0
        Dim distributionFD As Decimal = 0
        Dim distributionNonTax As Decimal = 0
        Dim distributionTaxe As Decimal = 0
        Dim distributionPrime As Decimal = 0

        ' montantAcompteRestant is what is left of the acompte after each step; montantTotalACP
        ' keeps the full amount for the final comparison.
        Dim montantAcompteRestant As Decimal = montantTotalACP

        Dim neededHon1 As Decimal
        Dim neededHon2 As Decimal
        Dim neededTaxe As Decimal
        Dim neededNonTaxable As Decimal
        Dim NeededFD As Decimal
        Dim neededHon As Decimal
        Dim neededBrut As Decimal

        ' The needed amounts are the operation's in-memory values, already reduced by any earlier
        ' acompte that returned transaction.
        neededHon = EvrorenCDec(rowOper("Honoraire"))
        neededHon1 = EvrorenCDec(rowOper("Hon1Montant"))
        neededHon2 = EvrorenCDec(rowOper("Hon2Montant"))
        NeededFD = EvrorenCDec(rowOper("FDMontant"))
        neededNonTaxable = EvrorenCDec(rowOper("NonTaxable"))
        neededTaxe = EvrorenCDec(rowOper("MontantTaxe"))
        neededBrut = EvrorenCDec(rowOper("MontantBrut"))

        ' Honoraire
        If neededHon > 0 Then
            ' Example: acompte 200 and fees 50 give distributionHon 50 and leave 150; fees of 250
            ' would take all 200 and leave 0.
            If neededHon <= montantAcompteRestant Then
                distributionHon = neededHon
                montantAcompteRestant = montantAcompteRestant - neededHon
            Else
                distributionHon = montantAcompteRestant
                montantAcompteRestant = 0
            End If
        End If

        'Separation des honoraires
        cFunctions.seperateHon(-distributionHon, neededHon1, neededHon2, distributionHon1, distributionHon2)

        ' seperateHon received the fee share negated, so its two parts are flipped back to
        ' positive here.
        distributionHon1 = distributionHon1 * -1
        distributionHon2 = distributionHon2 * -1

        'Frais divers
        If NeededFD > 0 Then
            ' FD takes at most what the fees left; once the acompte is exhausted, the later steps
            ' receive 0.
            If NeededFD <= montantAcompteRestant Then
                distributionFD = NeededFD
                montantAcompteRestant = montantAcompteRestant - NeededFD
            Else
                distributionFD = montantAcompteRestant
                montantAcompteRestant = 0
            End If
        End If

        ' Solde de prime et taxe dans cette classe. 
        If montantAcompteRestant > 0 Then
            DistributePrime(montantAcompteRestant, neededBrut, neededTaxe, neededNonTaxable, distributionPrime, distributionTaxe, distributionNonTax)
        End If

        Dim amountNeedToPay, amountPayed As Decimal

        amountPayed = 0

        ' Same split as in EncaissementOperAllAcompte: neededBrut 400 with distributionPrime 450
        ' gives 400 owed and 50 excess.
        If neededBrut > distributionPrime Then
            amountNeedToPay = distributionPrime
        ElseIf (neededBrut < 0) Then
            amountNeedToPay = 0
            amountPayed = distributionPrime
        Else
            amountNeedToPay = neededBrut
            amountPayed = distributionPrime - neededBrut
        End If

        ' Amounts are passed negated, so the payment operation stores them as negatives.
        generateOperNFrais(m_user, rowAcompte, rowOper, rowAcompte("NumOperation"), rowAcompte("DateEff"), rowAcompte("Reference").ToString(), EvrorenCDec(rowAcompte("MontantBrut")), -amountNeedToPay, -distributionTaxe, -distributionNonTax, -distributionHon, -distributionHon1, -distributionHon2, -distributionFD)
        '    2) Done (in genererOpernFrais  )

        SoldeANouvPol = distributionHon + distributionFD + amountNeedToPay + distributionTaxe

        ' NeedToBeSolde is the acompte less its premium excess; UpdateFacture subtracts it from
        ' the invoice's Acompte.
        NeedToBeSolde = montantTotalACP - amountPayed
        UpdatePolice(rowOper("FKClient"), rowOper("FkPolice"), SoldeANouvPol, amountNeedToPay, distributionTaxe, distributionNonTax, distributionHon, distributionHon1, distributionHon2, distributionFD)
        UpdateFacture(rowOper("NoFacture").ToString(), rowOper("FKClient"), rowOper("FkPolice"), NeedToBeSolde)

        Dim answer As e_acompte
        Dim solde As Decimal

        ' If solde > 0, the operation still owes and its in-memory amounts are reduced by what was
        ' applied. If solde < 0, the acompte has money left and its MontantBrut becomes the
        ' negated excess. If solde = 0, both are used up. Example: an operation total of 300
        ' against an acompte of 200 gives transaction; against 350 it gives MultipleAcompte. Only
        ' the DataRows change here; the database already holds the posted rows.
        solde = montantTotalTaxable - montantTotalACP

        If solde > 0 Then
            answer = e_acompte.transaction
            rowOper("MontantBrut") = EvrorenCDec(rowOper("MontantBrut")) - amountNeedToPay
            rowOper("NonTaxable") = EvrorenCDec(rowOper("NonTaxable")) - distributionNonTax
            rowOper("MontantTaxe") = EvrorenCDec(rowOper("MontantTaxe")) - distributionTaxe
            rowOper("Honoraire") = EvrorenCDec(rowOper("Honoraire")) - distributionHon
            rowOper("Hon1Montant") = EvrorenCDec(rowOper("Hon1Montant")) - distributionHon1
            rowOper("Hon2Montant") = EvrorenCDec(rowOper("Hon2Montant")) - distributionHon2
            rowOper("FDMontant") = EvrorenCDec(rowOper("FDMontant")) - distributionFD
        ElseIf solde < 0 Then
            answer = e_acompte.MultipleAcompte
            rowAcompte("MontantBrut") = EvrorenCDec(amountPayed * -1)
        ElseIf solde = 0 Then
            answer = e_acompte.soldeAcompte
        End If

        Return answer
    End Function

    ''' <summary>
    ''' Reduces Acompte on the invoice with this number for the client and policy; a blank number or
    ''' an invoice that is not found leaves everything unchanged. The amount is formatted with the
    ''' invariant culture so the SQL always gets a dot as decimal separator, and IFNULL treats a
    ''' NULL Acompte as 0.
    ''' </summary>
    Private Shared Sub UpdateFacture(ByVal NoFacutre As String, ByVal FKFicheClient As Integer, ByVal PoliceNum As Integer, ByVal MontantAcompte As Decimal)
        If Not NoFacutre.Trim() = "" Then
            Dim SqlStr = "UPDATE Factures SET Acompte = IFNULL(Acompte,0) - {0} WHERE PKFacture = {1};"

            Dim SqlStrF As String = "SELECT PKFacture FROM Factures WHERE NoFacture = '{0}' AND FkFicheClient = {1} AND PKPolice = {2} Limit 1"

            Dim FKFacture As Integer = G_DBConnection.GetDataScalar(String.Format(SqlStrF, EchapperSql(NoFacutre.ToString()), FKFicheClient.ToString(), PoliceNum.ToString()), 0)
            If Not FKFacture = 0 Then

                G_DBConnection.ExecuteNonQueryDistant(String.Format(SqlStr, MontantAcompte.ToString(System.Globalization.CultureInfo.InvariantCulture), FKFacture.ToString()))

            End If

        End If

    End Sub

    ''' <summary>
    ''' Subtracts each applied amount from its Polices balance. Solde drops by DistributeSolde,
    ''' which callers compute as fees + FD + owed premium + tax. Rows(0) assumes the policy exists.
    ''' </summary>
    Private Shared Sub UpdatePolice(ByVal FKFicheClient As Integer, ByVal PoliceNum As Integer, ByVal DistributeSolde As Decimal, _
                                    ByVal DistributePrime As Decimal, ByVal DistributeTax As Decimal, ByVal DistributeNonTax As Decimal, _
                                    ByVal DistributeHon As Decimal, ByVal DistributeHon1 As Decimal, ByVal DistributeHon2 As Decimal, ByVal DistributeFD As Decimal)

        Dim PolUpdate As New Dictionary(Of String, String)

        Dim rowPol As DataRow = G_DBConnection.GetDataTable("SELECT Solde, SoldeHon, SoldeHon1, SoldeHon2, SoldeFraisDivers, SoldeNonTax, SoldeTax, SoldePrime FROM Polices WHERE FKFicheClient = " & FKFicheClient.ToString() & " AND PoliceNum = " & PoliceNum, False).Rows(0)

        PolUpdate.Add("Solde", (EvrorenCDec(rowPol("Solde")) - EvrorenCDec(DistributeSolde)).ToString())
        PolUpdate.Add("SoldeHon", (EvrorenCDec(rowPol("SoldeHon")) - EvrorenCDec(DistributeHon)).ToString())
        PolUpdate.Add("SoldeHon1", (EvrorenCDec(rowPol("SoldeHon1")) - EvrorenCDec(DistributeHon1)).ToString())
        PolUpdate.Add("SoldeHon2", (EvrorenCDec(rowPol("SoldeHon2")) - EvrorenCDec(DistributeHon2)).ToString())
        PolUpdate.Add("SoldeFraisDivers", (EvrorenCDec(rowPol("SoldeFraisDivers")) - EvrorenCDec(DistributeFD)).ToString())
        PolUpdate.Add("SoldeNonTax", (EvrorenCDec(rowPol("SoldeNonTax")) - EvrorenCDec(DistributeNonTax)).ToString())
        PolUpdate.Add("SoldeTax", (EvrorenCDec(rowPol("SoldeTax")) - EvrorenCDec(DistributeTax)).ToString())

        PolUpdate.Add("SoldePrime", (EvrorenCDec(rowPol("SoldePrime")) - EvrorenCDec(DistributePrime)).ToString())


        G_DBConnection.Update("Polices", PolUpdate, "FKFicheClient = " & FKFicheClient.ToString() & " AND PoliceNum = " & PoliceNum, False)

    End Sub

    ''' <summary>
    ''' Shares an amount between premium, tax and non-taxable. When premium plus tax fits, tax and
    ''' non-taxable are taken in full and premium gets the rest, which may exceed SoldePrime;
    ''' callers treat that excess as overpayment. Otherwise tax gets its proportional share,
    ''' non-taxable gets the non-taxable ratio of the remainder, and premium gets the remainder.
    ''' MontantADistribuer is 0 on return in both branches.
    ''' </summary>
    Private Shared Sub DistributePrime(ByRef MontantADistribuer As Decimal, ByRef SoldePrime As Decimal, ByRef SoldeTaxe As Decimal,
                                                           ByRef SoldeNonTax As Decimal, ByRef DistributionPrime As Decimal, ByRef DistributionTaxe As Decimal, ByRef DistributionNonTax As Decimal)
        Dim divpri As Decimal
        Dim divtax As Decimal

        ' Example: amount 1200, premium 1000 and tax 90. Since 1090 fits, tax is 90, premium 1110,
        ' and non-taxable the whole SoldeNonTax.
        If (SoldePrime + SoldeTaxe) <= MontantADistribuer Then
            DistributionTaxe = SoldeTaxe
            MontantADistribuer -= SoldeTaxe
            DistributionNonTax = SoldeNonTax
            DistributionPrime = MontantADistribuer
            MontantADistribuer = 0
        Else

            ' Example: amount 545, premium 1000, tax 90, non-taxable 200. Tax = 545 * 90 / 1090 =
            ' 45.00, leaving 500; non-taxable = 500 * 0.2 = 100; premium = 500. A zero SoldePrime
            ' makes both ratios 0, so everything goes to premium.
            If SoldePrime <> 0 Then
                divpri = SoldeNonTax / SoldePrime
                divtax = SoldeTaxe / (SoldePrime + SoldeTaxe)
            Else
                divpri = 0
                divtax = 0
            End If

            DistributionTaxe = Math.Round(MontantADistribuer * divtax, 2)
            MontantADistribuer -= DistributionTaxe

            DistributionNonTax = Math.Round(MontantADistribuer * divpri, 2)
            DistributionPrime = MontantADistribuer
            MontantADistribuer = 0
        End If


    End Sub

    ''' <summary>
    ''' Writes the accounting for one applied acompte. If the acompte row is not yet flagged
    ''' Renverse, it first inserts a code ACP, sub-code Tr row with FKCodeSousCode 238 carrying the
    ''' acompte amount negated. It then always inserts a code E, sub-code Acp payment row with
    ''' FKCodeSousCode 51 under the acompte's NumOperation, and finally writes the FD share as Frais
    ''' rows.
    ''' </summary>
    Private Shared Sub generateOperNFrais(ByRef m_user As cEmployee, ByRef rowAcompte As DataRow, ByRef rowOper As DataRow, ByVal NumOper As Integer, ByVal DateEffective As Date,
                                          ByVal Reference As String, ByVal MontantAcompte As Decimal, ByVal Prime As Decimal, ByVal Tax As Decimal, ByVal NonTaxe As Decimal,
                                          ByVal Hon As Decimal, ByVal Hon1 As Decimal, ByVal Hon2 As Decimal, ByVal FD As Decimal)

        'Cette classe doit creer le 2 operation nécessaire.

        'AjouterOperation 1
        'DateOP = Current TIme, DateEffective = Date.Effectve de la police 

        Dim CurrentDate As Date = G_DBConnection.GetCurrentDateTime()

        ' Commissions are recomputed from the operation's rates on the signed premium and rounded
        ' to cents: Prime -500 at 12 % gives -60, and a producer rate of 50 on that gives -30.
        Dim Comm As Decimal = Math.Round(Prime * EvrorenCDec(rowOper("TauxComiComp")) / 100, 2)
        Dim CommProd As Decimal = Math.Round(Comm * EvrorenCDec(rowOper("TauxComiProd")) / 100, 2)
        Dim CommUser As Decimal = Math.Round(Comm * EvrorenCDec(rowOper("TauxComiUser")) / 100, 2)


        Dim dictio As New Dictionary(Of String, String)
        Dim dictioAcomp, dictioFacture As New Dictionary(Of String, String)


        ' The payment row takes its identity from the operation row, but the NumOperation, date
        ' and reference come from the acompte.
        GenerateStartDictioOper(m_user, dictio, rowOper, NumOper, DateEffective, Reference, rowOper("DateComHistCreer"))
        dictio.Add("FKCodeSousCode", "51")
        dictio.Add("Code", "E")

        dictio.Add("SousCode", "Acp")

        dictio.Add("MontantBrut", Prime.ToString())
        dictio.Add("TauxComiComp", rowOper("TauxComiComp").ToString())
        dictio.Add("MontantComiComp", Comm.ToString())
        dictio.Add("NonTaxable", NonTaxe.ToString())
        dictio.Add("MontantTaxe", Tax.ToString())
        dictio.Add("TauxTaxe", rowOper("TauxTaxe").ToString())
        dictio.Add("TauxComiProd", rowOper("TauxComiProd").ToString())
        dictio.Add("MontantComiProd", CommProd.ToString())
        dictio.Add("TauxComiUser", rowOper("TauxComiUser").ToString())
        dictio.Add("MontantComiUser", CommUser.ToString())
        dictio.Add("Honoraire", Hon.ToString())
        dictio.Add("Hon1Montant", Hon1.ToString())
        dictio.Add("Hon2Montant", Hon2.ToString())
        dictio.Add("FDMontant", FD.ToString())

        ' Renverse is set on the DataRow only, not in the database. An acompte paired again after
        ' MultipleAcompte therefore gets no second reversal row, and its reversal carries the
        ' amount it had at first use.
        If (CInt(rowAcompte("Renverse")) = 0) Then
            GenerateStartDictioOper(m_user, dictioAcomp, rowAcompte, NumOper, DateEffective, Reference, rowOper("DateComHistCreer"))

            dictioAcomp.Add("FKCodeSousCode", "238")
            dictioAcomp.Add("Code", "ACP")
            dictioAcomp.Add("SousCode", "Tr")
            dictioAcomp.Add("MontantBrut", (MontantAcompte * -1).ToString())
            G_DBConnection.Insert("Operation", dictioAcomp)

            rowAcompte("Renverse") = 1

        End If

        ' Insert returns the new key, which owns the Frais rows written next.
        Dim idLastOper As Integer = G_DBConnection.Insert("Operation", dictio)

        'Inserer Frais 
        SaveFraisAcompte(FD, CInt(rowOper("FKClient")), CInt(rowOper("FkPolice")), idLastOper, CInt(rowOper("FKSuccursale")))

    End Sub

    ''' <summary>
    ''' Posts an acompte left over after all operations. It reverses the acompte when not already
    ''' flagged, then inserts a code E, sub-code Acp row that books the whole amount as Honoraire
    ''' and Hon1Montant with the policy's tax rate, and adds the amount to Solde, SoldeHon and
    ''' SoldeHon1. Example: MontantBrut -75 lowers all three balances by 75. Both rows use the
    ''' acompte's PKOperation as NumOperation.
    ''' </summary>
    Private Shared Sub DistributeOverAcompte(ByRef rowAcompte As DataRow, ByRef m_user As cEmployee)

        'Variable
        Dim dictioAcomp, dictioFacture As New Dictionary(Of String, String)
        Dim requete As String
        Dim montantBrut As Decimal

        ' Renverse is read from the in-memory row, so an acompte already reversed during the walk
        ' gets no second reversal.
        If (CInt(rowAcompte("Renverse")) = 0) Then
            GenerateStartDictioOper(m_user, dictioAcomp, rowAcompte, CInt(rowAcompte("PKOperation")), CDate(rowAcompte("DateEff")), rowAcompte("Reference").ToString())
            dictioAcomp.Add("FKCodeSousCode", "238")
            dictioAcomp.Add("Code", "ACP")
            dictioAcomp.Add("SousCode", "Tr")
            dictioAcomp.Add("MontantBrut", (EvrorenCDec(rowAcompte("MontantBrut")) * -1).ToString())
            G_DBConnection.Insert("Operation", dictioAcomp)
        End If
        '    - Faire une addoperation

        GenerateStartDictioOper(m_user, dictioFacture, rowAcompte, CInt(rowAcompte("PKOperation")), CDate(rowAcompte("DateEff")), rowAcompte("Reference").ToString())
        dictioFacture.Add("FKCodeSousCode", "51")
        dictioFacture.Add("Code", "E")
        dictioFacture.Add("SousCode", "Acp")

        '        - Update les montant dans la facture. 
        dictioFacture.Add("Honoraire", EvrorenCDec(rowAcompte("MontantBrut")).ToString())
        dictioFacture.Add("Hon1Montant", EvrorenCDec(rowAcompte("MontantBrut")).ToString())

        dictioFacture.Add("TauxTaxe", G_DBConnection.GetDataScalar(String.Format("SELECT TaxeTaux FROM Polices WHERE FKFicheClient = {0} AND PoliceNum = {1}", rowAcompte("FKClient"), rowAcompte("FkPolice"))).ToString())

        G_DBConnection.Insert("Operation", dictioFacture)

        montantBrut = EvrorenCDec(rowAcompte("MontantBrut"))

        '        - update la policy qu'on fait. 

        requete = "UPDATE Polices SET Solde = {0}, SoldeHon = {1}, SoldeHon1 = {2} WHERE FKFicheClient = {3} AND PoliceNum = {4}"

        ' The increments are SQL expressions such as Solde + -75, evaluated by the server on the
        ' current balances rather than on values read earlier.
        G_DBConnection.ExecuteNonQueryDistant(String.Format(requete, "Solde + " & montantBrut, "SoldeHon + " & montantBrut, "SoldeHon1 + " & montantBrut, rowAcompte("FKClient").ToString(), rowAcompte("FkPolice").ToString()))

        '        - Ne touche pas a frais 


    End Sub

    ''' <summary>
    ''' Fills the columns shared by every operation inserted here from an operation-shaped row
    ''' (FKSuccursale, TypePol, NoIARD, PkProducteur), not from a Polices row. DateOp is the
    ''' server's current time and PKUser is the acting employee.
    ''' </summary>
    Private Shared Sub GenerateStartDictioOper(ByRef m_user As cEmployee,
                                                   ByRef dictioOper As Dictionary(Of String, String), ByRef rowInfoPol As DataRow,
                                                   ByVal NumOperation As Integer, ByVal DateEffective As Date,
                                                   ByRef Reference As String, Optional ByVal DateComHistCreer As Date = Nothing)

        Dim DateOp As Date = G_DBConnection.GetCurrentDateTime()
        ' An omitted date arrives as Nothing, which for Date equals Date.MinValue; it is replaced
        ' by the literal below through implicit string-to-Date conversion.
        If DateComHistCreer = Nothing Then
            DateComHistCreer = "1900-01-01"
        End If

        'Creation premiere Operation 

        dictioOper.Add("FKSuccursale", rowInfoPol("FKSuccursale").ToString())
        dictioOper.Add("FKCabinet", rowInfoPol("FKCabinet").ToString())
        dictioOper.Add("FKClient", rowInfoPol("FKClient").ToString())
        dictioOper.Add("FKClasse", rowInfoPol("FKClasse").ToString())
        dictioOper.Add("FKGenre", rowInfoPol("FKGenre").ToString())
        dictioOper.Add("FKCie", rowInfoPol("FKCie").ToString())

        ' The company tax value is read again from CieDetails on every call.
        dictioOper.Add("Tax", G_DBConnection.GetDataScalar(String.Format("SELECT Tax From CieDetails WHERE PKCieDetail = {0};", rowInfoPol("FKCie").ToString()), "Cabinet").ToString())

        dictioOper.Add("FkPolice", rowInfoPol("FkPolice").ToString())
        dictioOper.Add("FKFinancier", rowInfoPol("FKFinancier").ToString())
        dictioOper.Add("NumOperation", NumOperation.ToString())
        dictioOper.Add("Periode", rowInfoPol("Periode").ToString())
        dictioOper.Add("FKModule", rowInfoPol("FKModule").ToString())
        dictioOper.Add("TypePol", rowInfoPol("TypePol").ToString())
        dictioOper.Add("NoIARD", rowInfoPol("NoIARD").ToString())
        dictioOper.Add("DateOp", DateOp.ToMysqlDateTimeString())
        dictioOper.Add("DateEff", DateEffective.ToMysqlDateTimeString())
        ' DatePeriode is the later of the effective date and now.
        dictioOper.Add("DatePeriode", IIf((DateEffective > DateOp), DateEffective.ToMysqlDateTimeString(), DateOp.ToMysqlDateTimeString()).ToString())
        dictioOper.Add("DateComHistCreer", DateComHistCreer.ToMysqlDateTimeString())
        dictioOper.Add("PkProducteur", rowInfoPol("PkProducteur").ToString())
        dictioOper.Add("PKUser", m_user.ID.ToString())
        dictioOper.Add("Reference", Reference)

    End Sub


    ''' <summary>
    ''' Allocates a negative FD amount over the policy's fee types. Each type whose Frais total is
    ''' positive receives at most that total, negated, in the order returned, and whatever is left
    ''' goes to the branch's fee type described as Fees. Example: FD -60 with types totalling 40 and
    ''' 50 writes -40 and -20, and nothing reaches Fees. A zero or positive FD skips the loop, and a
    ''' positive one goes entirely to Fees.
    ''' </summary>
    Public Shared Sub SaveFraisAcompte(ByVal FD As Decimal, FKFicheClient As Integer, FKPolice As Integer, PKOper As Integer, FKSucc As Integer)

        Dim tableFrais As cEvrorenDataTable = G_DBConnection.GetDataTable("SELECT SUM(Montant) AS Montant, SUM(Taxe) AS Taxe, FKTypeFrais FROM Frais AS F WHERE F.`FKFicheClient` = " & FKFicheClient & " AND F.`FKPolice` = " & FKPolice & " GROUP BY FKTypeFrais HAVING Montant > 0 OR Taxe > 0;", False)
        ' Every Frais row written here shares the DateEff of the operation it belongs to.
        Dim dateEffFrais As String = CDate(G_DBConnection.GetDataScalar("SELECT DateEff FROM Operation WHERE PkOperation = " & PKOper.ToString())).ToMysqlDateTimeString()

        For Each rowFrais As DataRow In tableFrais.Rows
            If FD >= 0 Then
                Exit For
            End If

            Dim dictioFrais As New Dictionary(Of String, String)
            Dim montant As Decimal

            ' When the type holds more than what remains, the remainder is taken; otherwise the
            ' type's whole total, negated.
            If EvrorenCDec(rowFrais("Montant")) > Math.Abs(FD) Then
                montant = FD
            Else
                montant = EvrorenCDec(rowFrais("Montant")) * -1
            End If

            FD -= montant

            dictioFrais.Add("FKCabinet", "1")
            dictioFrais.Add("FKFicheClient", FKFicheClient.ToString())
            dictioFrais.Add("FKPolice", FKPolice.ToString())
            dictioFrais.Add("FKOper", PKOper.ToString())
            dictioFrais.Add("FKTypeFrais", rowFrais("FKTypeFrais").ToString())
            dictioFrais.Add("Montant", montant.ToString())
            dictioFrais.Add("DateEff", dateEffFrais)
            G_DBConnection.Insert("Frais", dictioFrais)
        Next

        'Le reste va dans les frais divers de la succursale
        If FD <> 0 Then
            Dim dictioFees As New Dictionary(Of String, String)
            ' The Fees type is looked up by its DescEN in the branch's FraisDivers list.
            Dim fkTypeFrais As Integer = CInt(G_DBConnection.GetDataScalar("SELECT PKFraisDivers FROM FraisDivers WHERE DescEN = 'Fees' AND FKSuccursale = " & FKSucc, 0))

            dictioFees.Add("FKCabinet", "1")
            dictioFees.Add("FKFicheClient", FKFicheClient.ToString())
            dictioFees.Add("FKPolice", FKPolice.ToString())
            dictioFees.Add("FKOper", PKOper.ToString())
            dictioFees.Add("FKTypeFrais", fkTypeFrais.ToString())
            dictioFees.Add("Montant", FD.ToString())
            dictioFees.Add("DateEff", dateEffFrais)
            G_DBConnection.Insert("Frais", dictioFees)
        End If

    End Sub

    ''' <summary>
    ''' Inserts the reversing operation for AnnulationEnPlein from the aggregate row, plus a second
    ''' row for company-paid fees when there are any. Both rows are numbered with the new key, and
    ''' the day-by-day billing amounts are recorded. It returns the main row's key.
    ''' </summary>
    Private Shared Function SaveOperation(ByRef user As cEmployee, ByRef dataTable As DataRow, ByRef policeDataRow As DataRow, ByRef ficheClientDataRow As DataRow,
                                          ByRef ficheClient As Integer, ByRef Police As Integer, ByRef toDate As Date, ByRef fromDate As Date,
                                          ByRef raisonCode As String, ByRef raisonDescription As String, ByVal tauxTaxe As Decimal) As Integer

        Dim currentDate As Date = G_DBConnection.GetCurrentDateTime()
        Dim dictioOper As New Dictionary(Of String, String)
        Dim dictioHonCie As New Dictionary(Of String, String)

        dictioOper.Add("FKSuccursale", policeDataRow("FKSuccursales").ToString())
        dictioOper.Add("FKClient", ficheClient.ToString())
        dictioOper.Add("FKClasse", policeDataRow("FKClasse").ToString())
        dictioOper.Add("FKGenre", policeDataRow("FKGenre").ToString())
        dictioOper.Add("FKCie", policeDataRow("FKCie").ToString())
        dictioOper.Add("Tax", G_DBConnection.GetDataScalar(String.Format("SELECT Tax From CieDetails WHERE PKCieDetail = {0};", policeDataRow("FKCie").ToString()), "Cabinet").ToString())
        dictioOper.Add("FkPolice", Police.ToString())
        dictioOper.Add("FKFinancier", policeDataRow("FKFinancier").ToString())
        dictioOper.Add("FKCabinet", policeDataRow("FKCabinet").ToString())
        ' Periode is the month difference between the two window dates, as computed by
        ' MonthDifference.
        dictioOper.Add("Periode", toDate.MonthDifference(fromDate).ToString())
        dictioOper.Add("FKModule", ficheClientDataRow("FKModule").ToString())

        dictioOper.Add("TypePol", "")
        ' Agency and direct modes are stored by their codes; any other mode stores the raw FKMode
        ' value.
        Select Case EvrorenCInt(policeDataRow("FKMode").ToString(), 0)
            Case g_PKAgence
                dictioOper("TypePol") = g_CodeAgence
            Case g_PKDirect
                dictioOper("TypePol") = g_CodeDirect
            Case Else
                dictioOper("TypePol") = policeDataRow("FKMode").ToString()
        End Select

        dictioOper.Add("Reference", "Annulation en plein")
        dictioOper.Add("NoIARD", policeDataRow("NoPolice").ToString())
        dictioOper.Add("DateOp", currentDate.ToMysqlDateString())
        dictioOper.Add("DateEff", fromDate.ToMysqlDateString())

        dictioOper.Add("DatePeriode", "")
        ' DatePeriode is the later of now and fromDate, while DateOp and DateEff are written as
        ' date-only strings.
        If currentDate > fromDate Then
            dictioOper("DatePeriode") = currentDate.ToMysqlDateTimeString()
        Else
            dictioOper("DatePeriode") = fromDate.ToMysqlDateTimeString()
        End If

        dictioOper.Add("UpdateDate", currentDate.ToMysqlDateTimeString())
        dictioOper.Add("DateComHistCreer", currentDate.ToMysqlDateTimeString())
        dictioOper.Add("Code", "X")

        dictioOper.Add("FKCodeSousCode", "")
        dictioOper.Add("SousCode", "")
        ' The sub-code depends on the last operation recorded before this insert: code N gives 21
        ' and N-T, anything else gives 23 and R-T.
        If cFunctions.GetLastAsString("Code", ficheClient, Police, Date.MinValue) = "N" Then
            dictioOper("FKCodeSousCode") = "21"
            dictioOper("SousCode") = "N-T"
        Else
            dictioOper("FKCodeSousCode") = "23"
            dictioOper("SousCode") = "R-T"
        End If

        dictioOper.Add("PkProducteur", policeDataRow("FKEmployer").ToString())
        dictioOper.Add("PKUser", user.ID.ToString())
        dictioOper.Add("RaisonCode", raisonCode)
        dictioOper.Add("RaisonDesc", raisonDescription)

        'Honoraires payes par la compagnie : operation separee
        If dataTable.Table.Columns.Contains("HonoraireByCie") AndAlso EvrorenCDec(dataTable("HonoraireByCie")) <> 0 Then
            ' The copy is taken before any amount is added to dictioOper, so the second row
            ' carries only the company-paid Honoraire, Hon1Montant and Hon2Montant with the same
            ' identity columns. When the column is missing or the fee is 0, dictioHonCie stays
            ' empty and no second row is written.
            dictioHonCie = New Dictionary(Of String, String)(dictioOper)
            dictioHonCie.Add("Honoraire", dataTable("HonoraireByCie").ToString())
            dictioHonCie.Add("Hon1Montant", dataTable("Hon1ByCie").ToString())
            dictioHonCie.Add("Hon2Montant", dataTable("Hon2ByCie").ToString())
        End If

        dictioOper.Add("MontantBrut", dataTable("MontantBrut").ToString())
        dictioOper.Add("MontantComiComp", dataTable("MontantComiComp").ToString())
        dictioOper.Add("TauxComiComp", "")
        dictioOper.Add("TauxTaxe", "")
        dictioOper.Add("TauxComiProd", "")
        dictioOper.Add("TauxComiUser", "")

        ' Rates are ratios of the reversed amounts, so the signs cancel. MontantBrut -1000 with
        ' commission -120 gives TauxComiComp 12.00 (the format #0.00# allows a third decimal), and
        ' a producer commission of -60 gives TauxComiProd 50.00. A zero premium sets every rate to
        ' 0, and a zero commission sets the producer and user rates to 0.
        If Decimal.Parse(dataTable("MontantBrut").ToString()) <> 0 Then
            dictioOper("TauxComiComp") = (Decimal.Parse(dataTable("MontantComiComp").ToString()) / Decimal.Parse(dataTable("MontantBrut").ToString()) * 100.0).ToString("#0.00#")
            dictioOper("TauxTaxe") = tauxTaxe.ToString("#0.00")
            If Decimal.Parse(dataTable("MontantComiComp").ToString()) <> 0 Then
                dictioOper("TauxComiProd") = (Decimal.Parse(dataTable("MontantComiProd").ToString()) / Decimal.Parse(dataTable("MontantComiComp").ToString()) * 100.0).ToString("#0.00")
                dictioOper("TauxComiUser") = (Decimal.Parse(dataTable("MontantComiUser").ToString()) / Decimal.Parse(dataTable("MontantComiComp").ToString()) * 100.0).ToString("#0.00")
            Else
                dictioOper("TauxComiProd") = "0"
                dictioOper("TauxComiUser") = "0"
            End If
        Else
            dictioOper("TauxComiComp") = "0"
            dictioOper("TauxTaxe") = "0"
            dictioOper("TauxComiProd") = "0"
            dictioOper("TauxComiUser") = "0"
        End If

        dictioOper.Add("NonTaxable", dataTable("NonTaxable").ToString())
        dictioOper.Add("MontantTaxe", dataTable("MontantTaxe").ToString())
        dictioOper.Add("MontantComiProd", dataTable("MontantComiProd").ToString())
        dictioOper.Add("MontantComiUser", dataTable("MontantComiUser").ToString())
        dictioOper.Add("Honoraire", dataTable("Honoraire").ToString())
        dictioOper.Add("Hon1Montant", dataTable("Hon1Montant").ToString())
        dictioOper.Add("Hon2Montant", dataTable("Hon2Montant").ToString())
        dictioOper.Add("FDMontant", dataTable("FDMontant").ToString())
        dictioOper.Add("NSF", "0")

        ' NumOperation is set after the insert because it equals the row's own key.
        Dim pkOperation As Integer = G_DBConnection.Insert("Operation", dictioOper)

        G_DBConnection.Update("Operation", New Dictionary(Of String, String) From {{"NumOperation", pkOperation.ToString()}}, "PkOperation = " & pkOperation.ToString(), False)

        ' The company-paid row is inserted after the main row, with the main key as NumOperation
        ' and HonPayedByCie = 1.
        If dictioHonCie.Count > 0 Then
            dictioHonCie.Add("NumOperation", pkOperation.ToString())
            dictioHonCie.Add("HonPayedByCie", "1")
            dictioHonCie.Add("TauxComiComp", dictioOper("TauxComiComp"))
            dictioHonCie.Add("TauxComiProd", dictioOper("TauxComiProd"))
            G_DBConnection.Insert("Operation", dictioHonCie)
        End If

        ' Records the window's commission, fees and FD for the new operation through
        ' InsertOperFactureMontantParJour.
        cFunctions.InsertOperFactureMontantParJour(fromDate, toDate, CDate(dictioOper("DatePeriode")), EvrorenCDec(dictioOper("MontantComiComp")), EvrorenCDec(dictioOper("Honoraire")), EvrorenCDec(dictioOper("FDMontant")), pkOperation, EvrorenCInt(dictioOper("FKClient"), 0), EvrorenCInt(dictioOper("FkPolice"), 0), EvrorenCInt(dictioOper("PkProducteur"), 0))

        Return pkOperation
    End Function

    ''' <summary>
    ''' Duplicates every claim row of the client, policy and DlSequence under NewDlSequence, copying
    ''' all the other listed columns as they are. The INSERT and SELECT column lists must stay in
    ''' the same order, since values are matched by position.
    ''' </summary>
    Public Shared Sub CopySinistres(ByVal NewDlSequence As Integer, ByVal FKFicheClient As Integer, ByVal NoPolice As Integer, ByVal DlSequence As Integer)

        Dim SqlInsert As String = "INSERT INTO `Sinistres` (`FKCabinet`, `FKSuccursales`, `FKFicheClient`, `NoClient`, `NoPolice`, `NoIARD`, `APCV`, `ParAgence`, `NoEmplacement`, `Emplacement`, `DescEmplacement`, `HabiAdress`, `HabiVille`, `HabiProv`, `HabiCodePostal`, `HabiBatiment`, `HabiContenu`, `Vh`, `AutoModele`, `AutoNoSerie`, `AutoAnnee`, `AutoType`, `Creancier`, `DRVNM`, `NoCond`, `CondNom`, `CondNoPermis`, `CondCodeOccupation`, `CondOccupation`, `CondEmployeur`, `SDateOp`, `Franchise`, `BIYN`, `PDYN`, `AccYN`, `ColYN`, `OPDYN`, `BYN`, `IYN`, `AYN`, `CYN`, `RYN`, `BI`, `PD`, `Acc`, `Col`, `OPD`, `Bat`, `Interrupt`, `Autre`, `EqCont`, `RespCiv`, `SDateEff`, `SDateFin`, `TypeSin`, `RespPourc`, `Montant`, `Frais`, `Reserve`, `CodeDetails`, `Details`, `Cie`, `Ferme`, `Recouvre`, `ScanImRef`, `CieRef`, `TiersNom`, `Assure`, `Ajusteur`, `Circonstances`, `ContactCie`, `ContactAj`, `DlDate`, `DlSequence`, `actif`, `DlRmk`, `AL`, `CAPL`, `B1L`, `B2L`, `B3L`, `B4L`, `BATL`, `DEPL`, `AUTL`, `CONL`, `RESPL`, `Vehicule`, `CieName`, `Comment`, `UpdateDate`, FKSinistreOriginal, SequenceAdded) "

        Dim SqlSelect As String = "(SELECT `FKCabinet`, `FKSuccursales`, `FKFicheClient`, `NoClient`, `NoPolice`, `NoIARD`, `APCV`, `ParAgence`, `NoEmplacement`, `Emplacement`, `DescEmplacement`, `HabiAdress`, `HabiVille`, `HabiProv`, `HabiCodePostal`, `HabiBatiment`, `HabiContenu`, `Vh`, `AutoModele`, `AutoNoSerie`, `AutoAnnee`, `AutoType`, `Creancier`, `DRVNM`, `NoCond`, `CondNom`, `CondNoPermis`, `CondCodeOccupation`, `CondOccupation`, `CondEmployeur`, `SDateOp`, `Franchise`, `BIYN`, `PDYN`, `AccYN`, `ColYN`, `OPDYN`, `BYN`, `IYN`, `AYN`, `CYN`, `RYN`, `BI`, `PD`, `Acc`, `Col`, `OPD`, `Bat`, `Interrupt`, `Autre`, `EqCont`, `RespCiv`, `SDateEff`, `SDateFin`, `TypeSin`, `RespPourc`, `Montant`, `Frais`, `Reserve`, `CodeDetails`, `Details`, `Cie`, `Ferme`, `Recouvre`, `ScanImRef`, `CieRef`, `TiersNom`, `Assure`, `Ajusteur`, `Circonstances`, `ContactCie`, `ContactAj`, `DlDate`, " & _
            NewDlSequence & _
            " AS `DlSequence`, `actif`, `DlRmk`, `AL`, `CAPL`, `B1L`, `B2L`, `B3L`, `B4L`, `BATL`, `DEPL`, `AUTL`, `CONL`, `RESPL`, `Vehicule`, `CieName`, `Comment`, `UpdateDate`, FKSinistreOriginal, SequenceAdded FROM `Sinistres` WHERE FKFicheClient = " & _
            FKFicheClient & " AND NoPolice = " & NoPolice & " AND DlSequence = " & DlSequence & ");"

        G_DBConnection.ExecuteNonQueryDistant(SqlInsert & SqlSelect)

    End Sub


    ''' <summary>
    ''' Subtracts the acompte's MontantBrut from SoldeAcompte, so an ACP row stored as -200 raises
    ''' SoldeAcompte by 200; a Nothing row is ignored.
    ''' </summary>
    Private Shared Sub UpdateAcomptePolice(ByVal RowAcompte As DataRow)

        If Not RowAcompte Is Nothing Then
            Dim acompteUpdate = "UPDATE Polices SET SoldeAcompte = SoldeAcompte - {0} WHERE FKFicheClient = {1} AND PoliceNum = {2};"
            Dim acompte = EvrorenCDec(RowAcompte("MontantBrut"))
            Dim fkFicheClientAcompte As Integer = RowAcompte("FKClient")
            Dim fkPoliceAcompte As Integer = RowAcompte("FkPolice")
            G_DBConnection.ExecuteNonQueryDistant(String.Format(acompteUpdate, acompte, fkFicheClientAcompte, fkPoliceAcompte))

        End If


    End Sub


    ''' <summary>
    ''' For each client and policy touched by the operation number, applies every unreversed PRE row
    ''' through ChargePreFact; returns True when at least one PRE row was applied.
    ''' </summary>
    Public Shared Function PreFacturation(ByVal NumOperation As Integer, ByRef user As cEmployee) As Boolean

        Dim result As Boolean = False

        ' GROUP BY FKClient, FKPolice leaves one row per pair; the other selected columns come
        ' from one of the grouped rows.
        Dim tableCodeOper As cEvrorenDataTable = G_DBConnection.GetDataTable("SELECT FKSuccursale,FKCabinet,FKClient,FKClasse,FKGenre,FKCie,FkPolice,FKFinancier,NumOperation,Periode,FKModule,TypePol,NoIARD,PkProducteur,FKCodeSousCode,`Code`,SousCode,DateOp,DateEff,DatePeriode, NoFacture,PKUser,TauxTaxe, FKPromoteurPolice1, FKPromoteurPolice2 FROM Operation WHERE NumOperation = " & NumOperation & " GROUP BY FKClient, FKPolice;", False)

        Dim RowCodeOper As DataRow
        Dim tabelPreoper As cEvrorenDataTable
        Dim RowPreFacture As DataRow
        For Each RowCodeOper In tableCodeOper.Rows

            'Rechercher si on a une prefacturation 
            tabelPreoper = G_DBConnection.GetDataTable("SELECT * FROM Operation WHERE `Code` = 'PRE' AND Renverse = 0 AND FKClient = " & RowCodeOper("FKClient").ToString() & " AND FkPolice = " & RowCodeOper("FkPolice").ToString(), False)

            'S'il y a on appel la command usePreFact qui va inserer faire tout les changements necessaire 
            'si non on pass a la prochaine client/police

            For Each RowPreFacture In tabelPreoper.Rows

                'Faire tout les changement nécessaire, 
                ChargePreFact(RowPreFacture, RowCodeOper, user)

                'Parce que on a fait une prefacture il faut save la necessité de preFacturer
                result = True

            Next

        Next

        Return result

    End Function

    ''' <summary>
    ''' The order is fixed: reverse the PRE entry, post its amounts as a real operation, bring the
    ''' invoice up to date, then move the policy balances.
    ''' </summary>
    Private Shared Sub ChargePreFact(ByRef rowPreFact As DataRow, ByRef rowOper As DataRow, ByRef user As cEmployee)

        usePreFact(rowPreFact, rowOper, user)

        InsertPreOper(rowPreFact, rowOper, user)

        InsertPreFacture(rowPreFact, rowOper)

        UpdatePrePolice(rowPreFact, rowOper)

    End Sub

    ''' <summary>
    ''' Inserts a code PRE, sub-code Tr row with FKCodeSousCode 71 that negates the pre-billed
    ''' amounts, dated like the triggering operation. It inverts the PRE row's Frais when FD is
    ''' non-zero, then flags every row of the PRE entry's NumOperation as Renverse so PreFacturation
    ''' will not apply it again.
    ''' </summary>
    Private Shared Sub usePreFact(ByRef row As DataRow, ByRef RowOper As DataRow, ByRef user As cEmployee)

        'Table Dictio
        Dim dictioOper As New Dictionary(Of String, Object)

        'Variable position 

        Dim FKSuccursale As String = row("FKSuccursale").ToString()
        Dim FKCabinet As String = row("FKCabinet").ToString()
        Dim FKClient As String = row("FKClient").ToString()
        Dim FKClasse As String = row("FKClasse").ToString()
        Dim FKGenre As String = row("FKGenre").ToString()
        Dim FKCie As String = row("FKCie").ToString()
        Dim FkPolice As String = row("FkPolice").ToString()
        Dim FKFinancier As String = row("FKFinancier").ToString()
        Dim Periode As String = row("Periode").ToString()
        Dim FKModule As String = row("FKModule").ToString()
        Dim TypePol As String = row("TypePol").ToString()
        Dim NoIARD As String = row("NoIARD").ToString()


        'Creation premiere Operation 

        dictioOper.Add("FKSuccursale", FKSuccursale)
        dictioOper.Add("FKCabinet", FKCabinet)
        dictioOper.Add("FKClient", FKClient)
        dictioOper.Add("FKClasse", FKClasse)
        dictioOper.Add("FKGenre", FKGenre)
        dictioOper.Add("FKCie", FKCie)

        dictioOper.Add("Tax", G_DBConnection.GetDataScalar(String.Format("SELECT Tax From CieDetails WHERE PKCieDetail = {0};", FKCie), "Cabinet").ToString())

        dictioOper.Add("FkPolice", FkPolice)
        dictioOper.Add("FKFinancier", FKFinancier)
        dictioOper.Add("NumOperation", row("NumOperation").ToString())
        dictioOper.Add("Periode", Periode)
        dictioOper.Add("FKModule", FKModule)
        dictioOper.Add("TypePol", TypePol)
        dictioOper.Add("NoIARD", NoIARD)

        dictioOper.Add("FKCodeSousCode", "71")

        dictioOper.Add("Code", "PRE")
        dictioOper.Add("SousCode", "Tr")
        dictioOper.Add("MontantBrut", (EvrorenCDec(row.Item("MontantBrut")) * -1).ToString())
        dictioOper.Add("MontantTaxe", (EvrorenCDec(row.Item("MontantTaxe")) * -1).ToString())
        dictioOper.Add("Honoraire", (EvrorenCDec(row.Item("Honoraire")) * -1).ToString())
        dictioOper.Add("Hon1Montant", (EvrorenCDec(row.Item("Hon1Montant")) * -1).ToString())
        dictioOper.Add("Hon2Montant", (EvrorenCDec(row.Item("Hon2Montant")) * -1).ToString())
        dictioOper.Add("FDMontant", (EvrorenCDec(row.Item("FDMontant")) * -1).ToString())
        dictioOper.Add("PKUser", user.ID.ToString())
        dictioOper.Add("PkProducteur", row("PkProducteur").ToString())
        ' HonPayedByCie and the promoter keys go in as the source column objects, not as strings.
        dictioOper.Add("HonPayedByCie", row("HonPayedByCie"))
        dictioOper.Add("FKPromoteurPolice1", row("FKPromoteurPolice1"))
        dictioOper.Add("FKPromoteurPolice2", row("FKPromoteurPolice2"))

        dictioOper.Add("DateOp", RowOper("DateOp").ToString())
        dictioOper.Add("DateEff", RowOper("DateEff").ToString())
        dictioOper.Add("DatePeriode", RowOper("DatePeriode").ToString())

        Dim preOper As Integer = G_DBConnection.Insert("Operation", dictioOper)

        If EvrorenCDec(dictioOper.Item("FDMontant")) <> 0 Then
            ' Frais rows are copied with sign -1, the triggering operation's DateEff and its
            ' invoice number.
            CopyFrais(CInt(row.Item("PkOperation")), preOper, -1, DateEffet:=CDate(RowOper("DateEff")).ToMysqlDateTimeString(), NoFacture:=RowOper("NoFacture").ToString())
        End If


        Dim dictioUpdateOper As New Dictionary(Of String, String)
        dictioUpdateOper.Add("Renverse", "1")
        ' The update matches NumOperation, so every row of the PRE group is flagged, not only this
        ' one.
        G_DBConnection.Update("Operation", dictioUpdateOper, "NumOperation = " & row.Item("NumOperation").ToString(), False)


    End Sub

    ''' <summary>
    ''' Copies every Frais row of OperFrom onto OperTo with Montant multiplied by Signe, a new
    ''' DateEff and an invoice number, while Taxe is copied as stored. The date and invoice number
    ''' go in quoted and escaped; the keys are formatted as numbers.
    ''' </summary>
    Private Shared Sub CopyFrais(ByRef OperFrom As Integer, ByRef OperTo As Integer, ByRef Signe As Integer, ByRef DateEffet As String, ByRef NoFacture As String)

        Dim SqlStrH As String = "INSERT INTO Frais(FKCabinet, FKFicheClient, FKPolice, FKOper, FKFacture, FKTypeFrais, Montant, Pourcent, Taxe, DateEff)" & vbNewLine & _
        "SELECT FKCabinet, FKFicheClient, FKPolice, {1} AS FKOper, '{4}' AS Facture, FKTypeFrais, Montant * {2} AS Montant, Pourcent, Taxe, '{3}'" & vbNewLine & _
        "FROM(Frais)" & vbNewLine & _
        "WHERE FKOper = {0};"

        G_DBConnection.ExecuteNonQueryDistant(String.Format(SqlStrH, OperFrom, OperTo, Signe, EchapperSql(DateEffet), EchapperSql(NoFacture)))

    End Sub


    ''' <summary>
    ''' Posts the pre-billed amounts, as stored on the PRE row, under the triggering operation's
    ''' identity, codes, dates, NumOperation and invoice. For code X or A operations it also records
    ''' day-by-day fee and FD amounts, and it copies the PRE row's Frais with sign +1 when FD is
    ''' non-zero.
    ''' </summary>
    Private Shared Sub InsertPreOper(ByRef row As DataRow, ByRef RowOper As DataRow, ByRef user As cEmployee)

        'Table Dictio
        Dim dictioOper As New Dictionary(Of String, Object)


        dictioOper.Add("MontantBrut", EvrorenCDec(row("MontantBrut")).ToString())
        dictioOper.Add("MontantTaxe", EvrorenCDec(row("MontantTaxe")).ToString())
        dictioOper.Add("Honoraire", EvrorenCDec(row("Honoraire")).ToString())
        dictioOper.Add("Hon1Montant", EvrorenCDec(row("Hon1Montant")).ToString())
        dictioOper.Add("Hon2Montant", EvrorenCDec(row("Hon2Montant")).ToString())
        dictioOper.Add("FDMontant", EvrorenCDec(row("FDMontant")).ToString())
        dictioOper.Add("PKUser", user.ID.ToString())

        'Creation premiere Operation 
        dictioOper.Add("FKSuccursale", RowOper("FKSuccursale").ToString())
        dictioOper.Add("FKCabinet", RowOper("FKCabinet").ToString())
        dictioOper.Add("FKClient", RowOper("FKClient").ToString())
        dictioOper.Add("FKClasse", RowOper("FKClasse").ToString())
        dictioOper.Add("FKGenre", RowOper("FKGenre").ToString())
        dictioOper.Add("FKCie", RowOper("FKCie").ToString())
        dictioOper.Add("Tax", G_DBConnection.GetDataScalar(String.Format("SELECT Tax From CieDetails WHERE PKCieDetail = {0};", RowOper("FKCie").ToString()), "Cabinet").ToString())

        dictioOper.Add("FkPolice", RowOper("FkPolice").ToString())
        dictioOper.Add("FKFinancier", RowOper("FKFinancier").ToString())
        dictioOper.Add("NumOperation", RowOper("NumOperation").ToString())
        dictioOper.Add("Periode", RowOper("Periode").ToString())
        dictioOper.Add("NoFacture", RowOper("NoFacture").ToString())
        dictioOper.Add("FKModule", RowOper("FKModule").ToString())
        dictioOper.Add("TypePol", RowOper("TypePol").ToString())
        dictioOper.Add("NoIARD", RowOper("NoIARD").ToString())
        dictioOper.Add("PkProducteur", RowOper("PkProducteur").ToString())


        dictioOper.Add("FKCodeSousCode", RowOper("FKCodeSousCode").ToString())
        dictioOper.Add("Code", RowOper("Code").ToString())
        dictioOper.Add("SousCode", RowOper("SousCode").ToString())

        dictioOper.Add("DateOp", RowOper("DateOp").ToString())
        dictioOper.Add("DateEff", RowOper("DateEff").ToString())
        dictioOper.Add("DatePeriode", RowOper("DatePeriode").ToString())
        dictioOper.Add("HonPayedByCie", row("HonPayedByCie"))
        dictioOper.Add("FKPromoteurPolice1", row("FKPromoteurPolice1"))
        dictioOper.Add("FKPromoteurPolice2", row("FKPromoteurPolice2"))

        'Insert la derniere operation
        Dim lastPreOper As Integer = G_DBConnection.Insert("Operation", dictioOper)

        'Besoin de Faire une mise a jour 
        If RowOper("Code").ToString() = "X" Or RowOper("Code").ToString() = "A" Then

            'Trouver la derniere operation pour associer a la derniere operation insérer 
            Dim FKPKOperation As String = cFunctions.GetLastAsString("PkOperation", RowOper("FKClient"), RowOper("FkPolice"), RowOper("DateEff"))

            'S'il n'y a pas de lastOperation associer au client et a la police avec une DateEffet inferieur, made up id
            If FKPKOperation.IsNullOrEmpty() Then
                FKPKOperation = "-5478954"
            End If

            'Rapport de OperFactureMontantParJour avec la derniere operation
            Dim SqlStrO = "SELECT * FROM OperFactureMontantParJour WHERE FKOperation = " & FKPKOperation

            ' The day-by-day amounts run from the operation's DateEff to the DateEcheance recorded
            ' for the policy's last earlier operation, or, when that operation has no such record,
            ' to one year after its DateEff.
            Dim tableFC As cEvrorenDataTable = G_DBConnection.GetDataTable(SqlStrO, False)

            If tableFC.Rows.Count > 0 Then

                cFunctions.InsertOperFactureMontantParJour(RowOper("DateEff"), tableFC(0)("DateEcheance"), RowOper("DatePeriode"), 0, EvrorenCDec(row("Honoraire")), EvrorenCDec(row("FDMontant")), lastPreOper, EvrorenCInt(RowOper("FKClient"), 0), EvrorenCInt(RowOper("FkPolice"), 0), EvrorenCInt(RowOper("PkProducteur"), 0))

            Else ' En theorie il va rentrer ici probablement jamais

                Dim EffPol As Date = G_DBConnection.GetDataScalar("SELECT DateEff FROM Operation WHERE PkOperation = " & FKPKOperation)
                cFunctions.InsertOperFactureMontantParJour(RowOper("DateEff"), EffPol.AddYears(1), RowOper("DatePeriode"), 0, EvrorenCDec(row("Honoraire")), EvrorenCDec(row("FDMontant")), lastPreOper, EvrorenCInt(RowOper("FKClient"), 0), EvrorenCInt(RowOper("FkPolice"), 0), EvrorenCInt(RowOper("PkProducteur"), 0))

            End If

        End If

        ' CDbl parses the string stored in the dictionary with the current culture.
        If CDbl(dictioOper.Item("FDMontant")) <> 0 Then
            CopyFrais(CInt(row.Item("PkOperation")), lastPreOper, 1, DateEffet:=CDate(RowOper("DateEff")).ToMysqlDateTimeString(), NoFacture:=RowOper("NoFacture").ToString())
        End If

    End Sub

    ''' <summary>
    ''' When the triggering operation has no invoice, a zero invoice is created and filled with the
    ''' pre-billed amounts, and its key becomes the NoFacture of every row with that operation
    ''' number. Otherwise the existing invoice row is copied without PKFacture and inserted again
    ''' with the pre-billed amounts, so two invoice rows share one NoFacture.
    ''' </summary>
    Private Shared Sub InsertPreFacture(ByRef row As DataRow, ByRef rowOper As DataRow)

        'Table Dictio 
        Dim dico As New Dictionary(Of String, Object)

        If (rowOper("NoFacture").ToString().Trim() = String.Empty) Then

            Dim FKPKFacture As Long = GenererFactureAZero(rowOper)
            dico("Acompte") = "0.00"
            dico("Montant") = row("MontantBrut").ToString()
            dico("TaxeMontan") = row("MontantTaxe").ToString()
            dico("Taxable") = row("MontantBrut").ToString()
            ' Total is assigned twice and the second value wins: premium + tax + fees + FD, for
            ' example 100 + 9 + 20 + 5 = 134.
            dico("Total") = (EvrorenCDec(row("MontantBrut")) + EvrorenCDec(row("MontantTaxe"))).ToString()
            dico("Honoraire") = row("Honoraire").ToString()
            dico("Hon1Montant") = row("Hon1Montant").ToString()
            dico("Hon2Montant") = row("Hon2Montant").ToString()
            dico("HonTotal") = row("Honoraire").ToString()
            dico("FDMontant") = row("FDMontant").ToString()
            dico("Total") = (EvrorenCDec(row("MontantBrut")) + EvrorenCDec(row("MontantTaxe")) + EvrorenCDec(row("Honoraire")) + EvrorenCDec(row("FDMontant"))).ToString()

            G_DBConnection.Update("Factures", dico, "PKFacture = " & FKPKFacture.ToString(), False)

            G_DBConnection.ExecuteNonQueryDistant("UPDATE Operation SET NoFacture = '" & FKPKFacture.ToString() & "' WHERE NumOperation =" & rowOper("NumOperation").ToString() & ";")

        Else

            Dim tableinfoFacture As cEvrorenDataTable = G_DBConnection.GetDataTable("SELECT * FROM Factures WHERE NoFacture = '" & EchapperSql(rowOper("NoFacture").ToString()) & "' AND FKFicheClient = " & row("FKClient").ToString() & " AND PKPolice = " & row("FkPolice").ToString(), False)

            For Each col As DataColumn In tableinfoFacture.Columns

                If col.ColumnName <> "PKFacture" Then
                    ' Rows(0) assumes the invoice was found for this number, client and policy.
                    dico.Add(col.ColumnName, tableinfoFacture.Rows(0).Item(col.ColumnName))
                End If

            Next

            dico("Acompte") = "0.00"
            dico("Montant") = row("MontantBrut").ToString()
            dico("TaxeMontan") = row("MontantTaxe").ToString()
            dico("Taxable") = row("MontantBrut").ToString()
            dico("Total") = (EvrorenCDec(row("MontantBrut")) + EvrorenCDec(row("MontantTaxe"))).ToString()
            dico("Honoraire") = row("Honoraire").ToString()
            dico("Hon1Montant") = row("Hon1Montant").ToString()
            dico("Hon2Montant") = row("Hon2Montant").ToString()
            dico("HonTotal") = row("Honoraire").ToString()
            dico("Total") = (EvrorenCDec(row("MontantBrut")) + EvrorenCDec(row("MontantTaxe")) + EvrorenCDec(row("Honoraire")) + EvrorenCDec(row("FDMontant"))).ToString()
            dico("FDMontant") = row("FDMontant").ToString()
            dico("FDMontantTaxe") = "0.00"

            G_DBConnection.Insert("Factures", dico)

        End If

    End Sub

    ''' <summary>
    ''' Builds a zero-amount invoice for the operation's policy and returns its key. A row is filled
    ''' from policy, branch and client details; a minimal row is inserted to obtain a key, read
    ''' back, overwritten column by column from the filled row, and saved.
    ''' </summary>
    Private Shared Function GenererFactureAZero(ByRef rowOper As DataRow) As Long

        'Parce que il n'y a pas de facture : on cree une facture dans facture a zero pour reprendre le trou 

        Dim policeTable As DataTable = G_DBConnection.GetDataTable("SELECT * from Polices WHERE FKFicheClient=" & rowOper.Item("FKClient").ToString() & " AND PoliceNum=" & rowOper.Item("FkPolice").ToString() & ";", False)

        Dim TableSuccursale As cEvrorenDataTable
        ' NewRow yields a detached row with the columns of the Factures query, which is the only
        ' use made of this query.
        Dim NewFacturesRow As DataRow = G_DBConnection.GetDataTableWithCommands("SELECT * FROM Factures WHERE PKFacture=-1;", "FKFacture", "").NewRow

        Dim TablePKFacture As cEvrorenDataTable
        Dim PKFacture As Long

        NewFacturesRow("FKCabinet") = policeTable.Rows(0)("FKCabinet")
        NewFacturesRow("FKSucc") = policeTable.Rows(0)("FKSuccursales")
        ' This number is replaced in the copy loop below, which writes the new PKFacture into
        ' NoFacture.
        NewFacturesRow("NoFacture") = "Oper-" & rowOper("NumOperation").ToString()
        NewFacturesRow("NoPolice") = policeTable.Rows(0)("NoPolice")
        NewFacturesRow("FkFicheClient") = policeTable.Rows(0)("FkFicheClient")
        NewFacturesRow("PKUser") = rowOper("PKUser").ToString()
        NewFacturesRow("FKProducteur") = policeTable.Rows(0)("FKEmployer")
        NewFacturesRow("PKPolice") = policeTable.Rows(0)("PoliceNum")
        NewFacturesRow("FKGenre") = policeTable.Rows(0)("FKGenre")
        NewFacturesRow("CodeImp") = "No"
        NewFacturesRow("Module") = policeTable.Rows(0)("FKModule")
        ' TypePol is the agency code when FKMode matches the configured agency mode and the direct
        ' code for every other mode.
        NewFacturesRow("TypePol") = If(policeTable.Rows(0)("FKMode").ToString() = mDeltek.g_Config.Mode.Agence.ToString(), g_CodeAgence, g_CodeDirect)
        NewFacturesRow("DateEff") = policeTable.Rows(0)("DateEffective")
        NewFacturesRow("DateEch") = policeTable.Rows(0)("DateEcheance")
        NewFacturesRow("DateFact") = rowOper("DateOp")
        NewFacturesRow("FKCodeSousCode") = rowOper("FKCodeSousCode")
        NewFacturesRow("Code") = rowOper("Code")
        NewFacturesRow("SousCode") = rowOper("SousCode")
        NewFacturesRow("TaxeTaux") = rowOper("TauxTaxe")
        NewFacturesRow("CodeImp") = "No"
        NewFacturesRow("Montant") = 0
        NewFacturesRow("TaxeMontan") = 0
        NewFacturesRow("Taxable") = 0
        NewFacturesRow("Total") = 0
        NewFacturesRow("Hon1Type") = 0
        NewFacturesRow("Hon1TauxTaxe") = 0
        NewFacturesRow("Hon1MontantTaxe") = 0
        NewFacturesRow("Hon1Montant") = 0
        NewFacturesRow("Hon2Type") = 0
        NewFacturesRow("Hon2TauxTaxe") = 0
        NewFacturesRow("Hon2MontantTaxe") = 0
        NewFacturesRow("Hon2Montant") = 0
        NewFacturesRow("MontantTotal") = 0
        NewFacturesRow("TaxeTotal") = 0
        NewFacturesRow("TaxableTotal") = 0
        NewFacturesRow("HonTotal") = 0
        NewFacturesRow("FDMontant") = 0
        NewFacturesRow("FDMontantTaxe") = 0
        NewFacturesRow("Montant") = 0
        NewFacturesRow("TaxeMontan") = 0
        NewFacturesRow("Taxable") = 0
        NewFacturesRow("Total") = 0
        NewFacturesRow("MontantTotal") = 0

        NewFacturesRow("FDMontant") = 0
        NewFacturesRow("Hon1Type") = 1
        NewFacturesRow("Hon1TauxTaxe") = 0
        NewFacturesRow("Hon1Montant") = 0

        NewFacturesRow("Hon2Type") = 2
        NewFacturesRow("Hon2TauxTaxe") = 0
        NewFacturesRow("Hon2Montant") = 0
        NewFacturesRow("Total") = 0
        NewFacturesRow("TaxeTotal") = 0
        NewFacturesRow("TaxableTotal") = 0
        NewFacturesRow("HonTotal") = 0
        NewFacturesRow("Honoraire") = 0
        NewFacturesRow("DatePremierCheque") = "1753-01-01"

        TableSuccursale = G_DBConnection.GetDataTable("SELECT * FROM Succursales WHERE ID=" & policeTable.Rows(0)("FKSuccursales").ToString() & ";", False)

        NewFacturesRow("NomCourtier") = TableSuccursale.Rows(0)("NomLongFR")
        NewFacturesRow("RueCourtier") = TableSuccursale.Rows(0)("Adresse1")
        NewFacturesRow("VilleCourtier") = TableSuccursale.Rows(0)("Adresse2")
        NewFacturesRow("MessageEnteteCourtier") = TableSuccursale.Rows(0)("MsgEnTeteFR")
        NewFacturesRow("FaxCourtier") = TableSuccursale.Rows(0)("TelFax")
        NewFacturesRow("TelCourtier") = TableSuccursale.Rows(0)("TelBurreau")
        NewFacturesRow("TelSansFraisCourtier") = TableSuccursale.Rows(0)("TelSansFrais")

        ' IntA is the branch rate times 12, so 1.5 gives 18; when the rate is not numeric both
        ' columns keep their defaults.
        If IsNumeric(TableSuccursale.Rows(0)("TauxInteret")) Then
            NewFacturesRow("IntM") = TableSuccursale.Rows(0)("TauxInteret")
            NewFacturesRow("IntA") = CDbl(TableSuccursale.Rows(0)("TauxInteret")) * 12
        End If

        TableSuccursale.Dispose()

        Dim FCTable As cEvrorenDataTable

        ' Table Clause 

        Dim ClauseDico As New Dictionary(Of String, Object)

        ClauseDico.Add("pWhere", " WHERE FC.PKFicheClient =" & policeTable.Rows(0)("FkFicheClient").ToString())
        ClauseDico.Add("pOrder", "")
        ClauseDico.Add("pChamps", "")
        ClauseDico.Add("pGroup", "")

        FCTable = G_DBConnection.GetDataTableFromStoredProcedure("SP_V_FicheClientDetail", ClauseDico)

        NewFacturesRow("AttDe") = FCTable.Rows(0)("Cli_AttDe").ToString().Trim()
        NewFacturesRow("Nom") = FCTable.Rows(0)("Cli_NomComplet").ToString().Trim()

        'Add rue / App

        If FCTable.Rows(0)("Cli_App").ToString().Trim() <> "" Then
            ' The apartment is appended after a comma only when the street text does not already
            ' contain it.
            If FCTable.Rows(0)("Cli_Rue").ToString().Trim().Contains(FCTable.Rows(0)("Cli_App").ToString()) Then
                NewFacturesRow("Rue") = FCTable.Rows(0)("Cli_Rue").ToString().Trim()
            Else
                NewFacturesRow("Rue") = (FCTable.Rows(0)("Cli_Rue").ToString() & ", " & FCTable.Rows(0)("Cli_App").ToString()).ToString().Trim()
            End If
        Else
            NewFacturesRow("Rue") = FCTable.Rows(0)("Cli_Rue").ToString().Trim()
        End If

        NewFacturesRow("Ville") = FCTable.Rows(0)("Cli_Ville")

        ' Province is left blank when the city text contains QC or PQ; otherwise the client's
        ' province is used, or Qc when that is empty.
        If InStr(FCTable.Rows(0)("Cli_Ville").ToString().Trim(), "QC") = 0 And InStr(FCTable.Rows(0)("Cli_Ville").ToString().Trim(), "PQ") = 0 Then
            If FCTable.Rows(0)("Cli_Province").ToString().Trim() <> "" Then
                NewFacturesRow("Province") = FCTable.Rows(0)("Cli_Province").ToString().Trim()
            Else
                NewFacturesRow("Province") = "Qc"
            End If
        Else
            NewFacturesRow("Province") = ""
        End If

        NewFacturesRow("CodePostal") = FCTable.Rows(0)("Cli_CodePostal").ToString().Trim()
        NewFacturesRow("NomAssure") = G_DBConnection.GetDataScalar("SELECT TRIM(CONCAT(IFNULL(C.Prenom,''),' ',IFNULL(C.Nom,''))) FROM Polices AS P LEFT JOIN Clients AS C ON C.PKClient = P.FKAssure WHERE P.FKFicheClient = " & policeTable.Rows(0)("FKFicheClient").ToString() & " AND P.PoliceNum = " & policeTable.Rows(0)("PoliceNum").ToString())
        NewFacturesRow("SalutClient") = G_DBConnection.GetDataScalar("SELECT DescFR FROM `LstSalutation` WHERE `Code`='" & EchapperSql(FCTable.Rows(0)("Cli_CodeSalut").ToString().Trim()) & "';", "").ToString()
        NewFacturesRow("SalutAssure") = G_DBConnection.GetDataScalar("SELECT DescFR FROM `LstSalutation` WHERE `Code`='" & EchapperSql(FCTable.Rows(0)("ASS_CodeSalut").ToString().Trim()) & "';", "").ToString()
        FCTable.Dispose()

        'Initial creation of Facture at 0 ratio 
        Try
            ' A minimal row with PKFacture -1 and FKCabinet -1 is inserted and LAST_INSERT_ID is
            ' read back; the copy loop later replaces its columns. If this insert throws, the
            ' catch block checks the row and may insert again without an explicit key, and any
            ' error there is swallowed.
            PKFacture = G_DBConnection.GetDataScalar("INSERT INTO Factures (PKFacture,FKCabinet,FkFicheClient,PKPolice) VALUES (-1,-1," & policeTable.Rows(0)("FkFicheClient").ToString() & "," & policeTable.Rows(0)("FKEmployer").ToString() & "); SELECT LAST_INSERT_ID();")
        Catch ex As Exception
            Try
                If CLng(G_DBConnection.GetDataScalar("SELECT FKCabinet FROM Factures WHERE FKFicheClient=" & policeTable.Rows(0)("FkFicheClient").ToString() & " AND PKFacture=" & PKFacture.ToString() & ";", 22)) <> -1 Then
                    PKFacture = G_DBConnection.GetDataScalar("INSERT INTO Factures (FKCabinet,FkFicheClient,PKPolice) VALUES (-1," & policeTable.Rows(0)("FkFicheClient").ToString() & "," & policeTable.Rows(0)("FKEmployer").ToString() & "); SELECT LAST_INSERT_ID();")
                End If
            Catch ex2 As Exception
            End Try
        End Try

        TablePKFacture = G_DBConnection.GetDataTableWithCommands("SELECT * FROM Factures WHERE FKFicheClient=" & policeTable.Rows(0)("FkFicheClient").ToString() & " AND PKFacture=" & PKFacture.ToString() & ";", "PKFacture", "")

        Dim preFactureRow As DataRow = TablePKFacture.Rows(0)

        ' Columns are copied by position from NewFacturesRow, so both tables must share the SELECT
        ' * FROM Factures column order. PKFacture is skipped and NoFacture receives the key.
        For i As Integer = 0 To TablePKFacture.Columns.Count - 1
            Dim key = TablePKFacture.Columns(i).ColumnName

            If key = "PKFacture" Then
                Continue For
            End If

            If key = "NoFacture" Then
                preFactureRow.Item(i) = PKFacture
            Else
                preFactureRow.Item(i) = NewFacturesRow.Item(i)
            End If

        Next

        ' The filled row is saved through the DataTable's generated commands.
        G_DBConnection.UpdateDataTableWithCommand(TablePKFacture, True)

        Return PKFacture

    End Function


    ''' <summary>
    ''' Adds the pre-billed amounts to SoldePrime, SoldeTax, SoldeHon and SoldeFraisDivers, and
    ''' their sum to Solde; company-paid fees count as 0. Example: premium 100, tax 9, company-paid
    ''' fees 20 and FD 5 raise Solde by 114.
    ''' </summary>
    Private Shared Sub UpdatePrePolice(ByRef row As DataRow, ByRef rowOper As DataRow)

        Dim montantBrut, montantTaxe, honoraire, fraisDivers As Decimal

        montantBrut = mDeltek.EvrorenCDec(row("MontantBrut"))
        montantTaxe = mDeltek.EvrorenCDec(row("MontantTaxe"))
        honoraire = mDeltek.EvrorenCDec(IIf(row("HonPayedByCie"), 0, row("Honoraire")))
        fraisDivers = mDeltek.EvrorenCDec(row("FDMontant"))

        Dim FKClient As Integer = rowOper("FKClient")
        Dim FkPolice As Integer = rowOper("FkPolice")

        Dim totalcreate As Decimal = montantBrut + montantTaxe + honoraire + fraisDivers

        G_DBConnection.ExecuteNonQueryDistant("UPDATE Polices SET SoldePrime = SoldePrime + " & montantBrut.ToString() & ", SoldeTax = SoldeTax + " & montantTaxe.ToString() & ", SoldeHon = SoldeHon + " & honoraire & ", SoldeFraisDivers = SoldeFraisDivers + " & fraisDivers.ToString() & ", Solde = Solde + " & totalcreate & " WHERE FKFicheClient = " & FKClient & " AND PoliceNum = " & FkPolice)

    End Sub

    ''' <summary>
    ''' One-off database migration for a tax rate change from 5 to 9 %. The correction steps select
    ''' rows with TauxTaxe = 5, so MiseAJourTauxTaxe, which rewrites the stored rates, must run
    ''' last.
    ''' </summary>
    Public Shared Sub ChangementTax()

        AjustementBDPourChangementTaxe()

        CorrectionOperationSoldeRestant()

        CorrectionOperFacturationApres()

        CorrectionOperEncaissementApres()

        MiseAJourTauxTaxe()

    End Sub

    ''' <summary>
    ''' First saves in InfoPoliceOri, then clears, the premium, tax and fee balances of policies
    ''' where those balances are non-zero but sum to 0. It then posts, for each client and policy of
    ''' agency-type operations, a code J, sub-code * row with FKCodeSousCode 43 holding the gap
    ''' between each Polices balance and the sum of its non-ACP operations. Finally it realigns
    ''' older operation tax rates to the genre rate, keeping the originals in
    ''' TauxTaxeOperAvant1Janvier.
    ''' </summary>
    Private Shared Sub AjustementBDPourChangementTaxe()

        G_DBConnection.CreateTableWhitSql("InfoPoliceOri", "CREATE TABLE `InfoPoliceOri`(`PKInfoPoliceOri` INT(11) NOT NULL AUTO_INCREMENT, `FKFicheClient` INT(11), `PoliceNum` INT(11), `SoldePrimeOri` DECIMAL(12,2), `SoldeTaxOri` DECIMAL(12,2), `SoldeHonOri` DECIMAL(12,2), PRIMARY KEY (`PKInfoPoliceOri`)) ENGINE=INNODB CHARSET=utf8 COLLATE=utf8_unicode_ci;", "0", "DATABASE()")
        ' Example: SoldePrime 100, SoldeTax -40 and SoldeHon -60 sum to 0, so they are saved here
        ' and then all set to 0 by the next statement.
        G_DBConnection.ExecuteNonQueryDistant("INSERT INTO InfoPoliceOri (FKFicheClient,PoliceNum,SoldePrimeOri,SoldeTaxOri,SoldeHonOri) (SELECT FKFicheClient, PoliceNum, SoldePrime, SoldeTax, SoldeHon FROM Polices WHERE (SoldePrime <> 0 OR SoldeTax <> 0 OR SoldeHon <> 0) AND SoldePrime + SoldeTax + SoldeHon = 0);")
        G_DBConnection.ExecuteNonQueryDistant("UPDATE Polices SET SoldePrime = 0, SoldeTax = 0, SoldeHon = 0 WHERE (SoldePrime <> 0 OR SoldeTax <> 0 OR SoldeHon <> 0) AND SoldePrime + SoldeTax + SoldeHon = 0;")
        ' Example: SoldePrime 1000 against operations summing to 950 gives an adjustment row with
        ' MontantBrut 50; policies whose five differences are all 0 get no row. Because this runs
        ' after the zeroing above, the cleared balances are compared as 0.
        G_DBConnection.ExecuteNonQueryDistant("INSERT INTO Operation (`FKSuccursale`,`FKCabinet`,`FKClient`,`FKClasse`,`FKGenre`,`FKCie`,`FkPolice`,`FKFinancier`,`FKCodeSousCode`,`Periode`,`FKModule`, " & _
                                                                                    "`TypePol`, `NoIARD`, `DateOp`, `DateEff`, `DatePeriode`,`DateComHistCreer`,`Code`,`SousCode`, " & _
                                                                                    "`MontantBrut`, `NonTaxable`, `MontantTaxe`, `TauxTaxe`, `PkProducteur`, `PKUser`, `Honoraire`, `FDMontant`,`Reference`)" & vbNewLine &
                                              "(SELECT " & vbNewLine &
                                              "P.`FKSuccursales`," & vbNewLine &
                                              "P.`FKCabinet`," & vbNewLine &
                                              "P.`FKFicheClient`," & vbNewLine &
                                              "P.`FKClasse`," & vbNewLine &
                                              "P.`FKGenre`," & vbNewLine &
                                              "P.`FKCie`," & vbNewLine &
                                              "P.`PoliceNum`," & vbNewLine &
                                              "P.`FKFinancier`," & vbNewLine &
                                              "43 AS FKCodeSousCode," & vbNewLine &
                                              "P.`Periode`," & vbNewLine &
                                              "P.`FKModule`," & vbNewLine &
                                              "O.TypePol," & vbNewLine &
                                              "O.NoIARD," & vbNewLine &
                                              "'1900-12-01'," & vbNewLine &
                                              "'1900-12-01'," & vbNewLine &
                                              "'1900-12-01'," & vbNewLine &
                                              "'1900-12-01' AS DateCom," & vbNewLine &
                                              "'J'," & vbNewLine &
                                              "'*'," & vbNewLine &
                                              "P.`SoldePrime` - SUM(O.MontantBrut) AS DiffBrut," & vbNewLine &
                                              "P.`SoldeNonTax` - SUM(O.`NonTaxable`)  AS DiffNoTax,  " & vbNewLine &
                                              "P.`SoldeTax` - SUM(O.MontantTaxe) AS DiffTaxe," & vbNewLine &
                                              "O.TauxTaxe," & vbNewLine &
                                              "O.PkProducteur," & vbNewLine &
                                              "3 AS FKUser," & vbNewLine &
                                              "P.`SoldeHon` - SUM(O.Honoraire) AS DiffHon," & vbNewLine &
                                              "P.`SoldeFraisDivers` - SUM(O.`FDMontant`) AS DiffFrais," & vbNewLine &
                                              "'Ajustement pour changement de Taxe'" & vbNewLine &
                                              "FROM" & vbNewLine &
                                              "Operation AS O " & vbNewLine &
                                              "LEFT JOIN Polices AS P " & vbNewLine &
                                              "  ON P.`FKFicheClient` = O.`FKClient` " & vbNewLine &
                                              "  AND P.`PoliceNum` = O.`FkPolice` " & vbNewLine &
                                              "  WHERE O.TypePol = 'A' AND O.`Code` <> 'ACP'" & vbNewLine &
                                              "GROUP BY O.`FKClient`," & vbNewLine &
                                              "  O.`FkPolice`" & vbNewLine &
                                              "  HAVING DiffBrut <> 0 " & vbNewLine &
                                              "  OR DiffNoTax <> 0" & vbNewLine &
                                              "  OR DiffTaxe <> 0" & vbNewLine &
                                              "  OR DiffHon <> 0" & vbNewLine &
                                              "  OR DiffFrais <> 0);")
        ' Numbers only the J rows that are still unnumbered.
        G_DBConnection.ExecuteNonQueryDistant("UPDATE Operation SET NumOperation = PkOperation WHERE NumOperation IS NULL AND `Code` = 'J';")

        G_DBConnection.CreateTableWhitSql("TauxTaxeOperAvant1Janvier", "CREATE TABLE `TauxTaxeOperAvant1Janvier`(`PKTauxTaxeOperAvant1Janvier` INT(11) NOT NULL AUTO_INCREMENT, `FKOperation` INT(11), `TauxTaxeOri` DECIMAL(5,3), PRIMARY KEY (`PKTauxTaxeOperAvant1Janvier`));", "0", "DATABASE()")
        G_DBConnection.ExecuteNonQueryDistant("ALTER TABLE `Polices` ADD INDEX (`PoliceNum`, `FKFicheClient`);")
        ' Original rates are copied before the UPDATE below overwrites them. The rows concerned
        ' are agency operations dated before the cutoff whose rate differs from the genre rate,
        ' whose client has TPA = Y, and whose policy rate is not 0.
        G_DBConnection.ExecuteNonQueryDistant("INSERT INTO TauxTaxeOperAvant1Janvier (FKOperation,TauxTaxeOri) (SELECT O.`PkOperation`, O.`TauxTaxe` FROM Operation AS O JOIN Genres AS G ON G.`PKGenre` = O.`FKGenre` JOIN FicheClient AS FC ON FC.`PKFicheClient` = O.`FKClient` JOIN Polices AS P ON P.FKFicheClient = O.FKClient AND P.PoliceNum = O.FkPolice " & _
" WHERE O.`TauxTaxe` <> G.`TauxTaxe` AND O.`TypePol` = 'A' " & _
"AND O.`DatePeriode` < '2015-01-01' " & _
"AND FC.TPA = 'Y' " & _
"AND P.TaxeTaux <> 0);")
        G_DBConnection.ExecuteNonQueryDistant("UPDATE Operation AS O JOIN Genres AS G ON G.`PKGenre` = O.`FKGenre` JOIN FicheClient AS FC " & _
"ON FC.`PKFicheClient` = O.`FKClient` " & _
"JOIN Polices AS P ON P.FKFicheClient = O.`FKClient` " & _
"AND P.PoliceNum = O.FkPolice " & _
"SET O.`TauxTaxe` = G.`TauxTaxe` " & _
"WHERE O.`TauxTaxe` <> G.`TauxTaxe` " & _
"AND O.`TypePol` = 'A' " & _
"AND O.`DatePeriode` < '2015-01-01' " & _
"AND FC.TPA = 'Y' " & _
"AND P.TaxeTaux <> 0;")


    End Sub

    ''' <summary>
    ''' For each client and policy, finds the premium and non-taxable totals of operations before
    ''' the cutoff at rate 5, excluding direct-mode rows other than E, M, J and T and codes DUP, D,
    ''' ACP and PRE. It computes the tax at 5 and at 9 %, adds the difference to SoldeTax and Solde,
    ''' and posts a pair of code A, sub-code - rows with FKCodeSousCode 29: one reversing at 5 %,
    ''' one reposting at 9 %.
    ''' </summary>
    Private Shared Sub CorrectionOperationSoldeRestant()
        G_DBConnection.CreateTableWhitSql("SoldeRestant", "CREATE TABLE `SoldeRestant` (`PKSoldeRestant` int(11) NOT NULL AUTO_INCREMENT,`FKFicheClient` int(11) DEFAULT NULL,`PoliceNum` int(11) DEFAULT NULL,`MontantPrime` decimal(12,2) DEFAULT NULL,`NonTaxable` decimal(12,2) DEFAULT NULL,`Taxe5pour` decimal(12,2) DEFAULT NULL,`Taxe9Pour` decimal(12,2) DEFAULT NULL,`TaxeExtra` decimal(12,2) DEFAULT NULL,PRIMARY KEY (`PKSoldeRestant`)) ENGINE=InnoDB AUTO_INCREMENT=256 DEFAULT CHARSET=utf8 COLLATE=utf8_unicode_ci", "0", "DATABASE()")
        G_DBConnection.ExecuteNonQueryDistant("INSERT INTO SoldeRestant (FKFicheClient,PoliceNum,MontantPrime, NonTaxable) " & _
            "(SELECT " & _
                    "O.FKClient, " & _
                    "O.FkPolice, " & _
                    "SUM(IF(((O.`TypePol`='D' AND O.`Code` NOT IN ('E','M','J','T')) OR `O`.`Code`='DUP' OR `O`.`Code`='D' OR O.`Code` IN ('ACP','PRE')),0,(`O`.`MontantBrut`))) AS MontantBrut, " & _
                    "SUM(IF(((O.`TypePol`='D' AND O.`Code` NOT IN ('E','M','J','T')) OR `O`.`Code`='DUP' OR `O`.`Code`='D' OR O.`Code` IN ('ACP','PRE')),0,(`O`.NonTaxable))) AS NonTaxable " & _
                "FROM Operation AS O " & _
                    "WHERE O.`DatePeriode` < '2015-01-01' " & _
                    "AND O.`TauxTaxe` = 5 " & _
                    "GROUP BY O.`FKClient`, O.FkPolice " & _
                    "HAVING MontantBrut > 0);")

        ' Example: MontantPrime 1000 and NonTaxable 200 give Taxe5pour 40.00, Taxe9pour 72.00 and
        ' TaxeExtra 32.00.
        G_DBConnection.ExecuteNonQueryDistant("UPDATE SoldeRestant SET Taxe5pour = ROUND((MontantPrime - NonTaxable) * 0.05,2);")
        G_DBConnection.ExecuteNonQueryDistant("UPDATE SoldeRestant SET Taxe9pour = ROUND((MontantPrime - NonTaxable) * 0.09,2);")
        G_DBConnection.ExecuteNonQueryDistant("UPDATE SoldeRestant SET TaxeExtra = (Taxe9Pour - Taxe5pour);")
        ' SoldeTax and Solde both rise by TaxeExtra; the premium balances are untouched because
        ' the reversing and reposting premiums cancel.
        G_DBConnection.ExecuteNonQueryDistant("UPDATE Polices AS P JOIN SoldeRestant AS SR ON SR.FKFicheClient = P.FKFicheClient AND SR.PoliceNum = P.PoliceNum SET P.SoldeTax = P.SoldeTax + SR.TaxeExtra, P.Solde = P.Solde + SR.TaxeExtra;")
        ' The UNION is ordered by client, policy and rate, so that for each policy the rate 5
        ' reversal comes before its rate 9 row; CheckForMissingReceipt pairs the two by that key
        ' order.
        G_DBConnection.ExecuteNonQueryDistant("INSERT INTO Operation (`FKSuccursale`,`FKCabinet`,`FKClient`,`FKClasse`,`FKGenre`,`FKCie`,`FkPolice`,`FKFinancier`,`FKCodeSousCode`,`Periode`,`FKModule`," & _
            "`TypePol`,`NoIARD`,`DateOp`,`DateEff`,`DatePeriode`,`DateComHistCreer`,`Code`,`SousCode`," & _
            "`MontantBrut`,`NonTaxable`,`MontantTaxe`,`TauxTaxe`,`PkProducteur`,`PKUser`,`Reference`,`UpdateDate`)" & vbNewLine & _
        "(SELECT * FROM" & vbNewLine & _
        "(SELECT P.`FKSuccursales`,P.`FKCabinet`,P.`FKFicheClient`,P.`FKClasse`,P.`FKGenre`,P.`FKCie`,P.`PoliceNum`," & vbNewLine & _
            "P.`FKFinancier`,29 AS `FKCodeSousCode`,P.`Periode`,P.`FKModule`,'A' AS `TypePol`,P.`NoPolice`,NOW() AS DateOp," & vbNewLine & _
            "'2014-12-31' AS `DateEff`,'2014-12-31' AS `DatePeriode`,'2014-12-31' AS `DateComHistCreer`,'A' AS `Code`," & vbNewLine & _
            "'-' AS `SousCode`,SR.MontantPrime * -1 AS MontantBrut,SR.`NonTaxable` * -1,ROUND((SR.`MontantPrime`- SR.NonTaxable) * 0.05,2) * -1 AS `MontantTaxe`," & vbNewLine & _
            "5.00 AS `TauxTaxe`,P.FKEmployer AS `PkProducteur`,3 AS `PKUser`,'Modification à cause du changement de taxe' AS `Reference`,NOW() AS `UpdateDate`" & vbNewLine & _
        " FROM `SoldeRestant` AS SR JOIN Polices AS P ON P.`FKFicheClient` = SR.FKFicheClient AND P.`PoliceNum` = SR.PoliceNum" & vbNewLine & _
        "UNION" & vbNewLine & _
        "SELECT P.`FKSuccursales`,P.`FKCabinet`,P.`FKFicheClient`,P.`FKClasse`,P.`FKGenre`,P.`FKCie`,P.`PoliceNum`," & vbNewLine & _
            "P.`FKFinancier`,29 AS `FKCodeSousCode`,P.`Periode`,P.`FKModule`,'A' AS `TypePol`,P.`NoPolice`,NOW() AS DateOp," & vbNewLine & _
            "'2014-12-31' AS `DateEff`,'2014-12-31' AS `DatePeriode`,'2014-12-31' AS `DateComHistCreer`,'A' AS `Code`," & vbNewLine & _
            "'-' AS `SousCode`,SR.MontantPrime AS MontantBrut,SR.`NonTaxable`,ROUND((SR.`MontantPrime`- SR.NonTaxable) * 0.09,2) AS `MontantTaxe`," & vbNewLine & _
            "9.00 AS `TauxTaxe`,P.FKEmployer AS `PkProducteur`,3 AS `PKUser`,'Modification à cause du changement de taxe' AS `Reference`," & vbNewLine & _
            "NOW() AS `UpdateDate`" & _
            "FROM `SoldeRestant` AS SR JOIN Polices AS P ON P.`FKFicheClient` = SR.FKFicheClient AND P.`PoliceNum` = SR.PoliceNum" & vbNewLine & _
         " ORDER BY FKFicheClient, PoliceNum, TauxTaxe) AS O);")
        ' Invoices for the new rows are made at once, while SoldeRestant still lists these
        ' policies.
        CheckForMissingReceipt()


    End Sub

    ''' <summary>
    ''' Numbers and invoices the code 29 rows. A negative row keeps its own key as NumOperation, a
    ''' positive one takes its key minus 1, and NoFacture is the negated number: keys 801 (reversal)
    ''' and 802 (reposting) both get NumOperation 801 and NoFacture -801. One invoice is then
    ''' inserted for each such row that has none, but only for policies listed in SoldeRestant.
    ''' </summary>
    Private Shared Sub CheckForMissingReceipt()

        G_DBConnection.ExecuteNonQueryDistant("UPDATE Operation SET NumOperation = IF(MontantBrut < 0,PkOperation, PkOperation - 1), NoFacture = IF(MontantBrut < 0,PkOperation, PkOperation - 1) * -1 WHERE NumOperation IS NULL AND FKCodeSousCode = 29;")
        G_DBConnection.ExecuteNonQueryDistant("ALTER TABLE `Factures` ADD INDEX (`NoFacture`);")
        G_DBConnection.ExecuteNonQueryDistant("INSERT INTO Factures (`FKCabinet`,`FKSucc`,`NoFacture`,`NoPolice`,`FkFicheClient`,`PKUser`,`FKProducteur`,`PKPolice`,`FKGenre`,`FKCodeSousCode`," & vbNewLine &
             "             `CodeImp`,`Module`,`TypePol`,`DateEff`,`DateEch`,`DateFact`,`Code`,`SousCode`,`Montant`,`TaxeMontan`,`TaxeTaux`,`Taxable`,`Total`," & vbNewLine &
             "             `MontantTotal`,`TaxeTotal`,`TaxableTotal`, `NomCourtier`,`RueCourtier`,`VilleCourtier`,`MessageEnteteCourtier`,`FaxCourtier`," & vbNewLine &
             "             `TelCourtier`,`TelSansFraisCourtier`,`AttDe`,`SalutClient`,`Nom`,`Rue`,`Ville`,`Province`,`CodePostal`,`SalutAssure`,`NomAssure`,`UpdateDate`, Commentaire)" & vbNewLine &
"SELECT O.`FKCabinet`, O.`FKSuccursale`, O.`NoFacture`, O.`NoIARD`, O.`FKClient`, O.`PKUser`, O.`PkProducteur`, O.`FkPolice`, O.`FKGenre`, O.`FKCodeSousCode`, 'No', O.`FKModule`, O.`TypePol`, '2015-01-01' AS `DateEff`, P.`DateEcheance`, O.`DateEff`, O.`Code`, O.`SousCode`, O.`MontantBrut`, O.`MontantTaxe`, O.`TauxTaxe`, O.`MontantBrut` - O.NonTaxable AS Taxable, O.MontantBrut + O.MontantTaxe, 0 AS MontantTotal, SR.TaxeExtra AS TaxeTotal, ABS(O.`MontantBrut` - O.NonTaxable) AS TaxableTotal," & vbNewLine &
"S.NomLongFR, S.Adresse1, S.Adresse2, S.MsgEnTeteFR, S.TelFax, S.TelBurreau, S.TelSansFrais, C.AttDe, LS.DescFR, TRIM(CONCAT(TRIM(IFNULL(C.Prenom,'')),' ',TRIM(IFNULL(C.Nom,'')))) AS NomClient, TRIM(CONCAT(C.Rue,' ',IFNULL(C.App,''))), C.Ville, C.Province, C.CodePostal, LSA.DescFR, TRIM(CONCAT(TRIM(IFNULL(CA.Prenom,'')),' ',TRIM(IFNULL(CA.Nom,'')))) AS NomAssure, NOW(), O.PkOperation" & vbNewLine &
"FROM Operation AS O" & vbNewLine &
"LEFT JOIN Factures AS F" & vbNewLine &
"  ON F.`NoFacture` = O.`NoFacture`" & vbNewLine &
"JOIN Polices AS P" & vbNewLine &
"  ON P.`FKFicheClient` = O.`FKClient`" & vbNewLine &
"  AND P.`PoliceNum` = O.`FkPolice`" & vbNewLine &
"JOIN SoldeRestant AS SR" & vbNewLine &
"  ON SR.FKFicheClient = O.FKClient" & vbNewLine &
"  AND SR.PoliceNum = O.FkPolice" & vbNewLine &
"JOIN Succursales AS S" & vbNewLine &
"  ON S.ID = O.FKSuccursale" & vbNewLine &
"JOIN Clients AS C" & vbNewLine &
"  ON C.PKClient = P.FKClient" & vbNewLine &
"JOIN Clients AS CA" & vbNewLine &
"  ON CA.PKClient = P.FKAssure" & vbNewLine &
"JOIN LstSalutation AS LS" & vbNewLine &
"  ON LS.`Code` = C.CodeSalut" & vbNewLine &
"JOIN LstSalutation AS LSA" & vbNewLine &
"  ON LSA.`Code` = CA.CodeSalut" & vbNewLine &
"WHERE F.`PKFacture` IS NULL" & vbNewLine &
"AND O.NoFacture LIKE '-%'" & vbNewLine &
"AND O.`FKCodeSousCode` = 29;")

        ' Invoices still numbered with a leading minus are renumbered to the smallest PKFacture of
        ' their group, so both invoices of a pair share that number.
        Dim UpdateNoFacture As String = "UPDATE Factures AS F JOIN (SELECT MIN(PKFacture) AS NewNoFacture, NoFacture FROM Factures WHERE noFacture LIKE '-%' GROUP BY NoFacture) AS NF ON NF.NoFacture = F.`NoFacture` SET F.NoFacture = NF.NewNoFacture;"
        G_DBConnection.ExecuteNonQueryDistant(UpdateNoFacture)

        ' Commentaire was filled with the operation key at insert, so the new invoice number is
        ' copied back to the operation it came from.
        Dim UpdateFacturesWithOperation As String = "UPDATE Factures AS F JOIN Operation AS O ON O.`FKClient` = F.`FkFicheClient` AND O.`FkPolice` = F.`PKPolice` AND O.`PkOperation` = F.`Commentaire` SET O.`NoFacture` = F.`NoFacture` WHERE F.`NoFacture` <> O.`NoFacture`;"
        G_DBConnection.ExecuteNonQueryDistant(UpdateFacturesWithOperation)

    End Sub

    ''' <summary>
    ''' Covers agency operations at rate 5 dated on or after the cutoff, in subcodes flagged
    ''' GroupFacture and not reversed. For each, it stages in OperationApresJanvier one row negating
    ''' the operation and one row reposting it with tax at 9 % of its taxable part. It adds the net
    ''' tax change to SoldeTax and Solde, copies the staged rows into Operation, and invoices them.
    ''' </summary>
    Private Shared Sub CorrectionOperFacturationApres()

        Dim CreateOperationApres As String = "CREATE TABLE OperationApresJanvier LIKE Operation;"

        Dim InsertOpertionApres As String = "INSERT INTO {0} (`FKSuccursale`,`FKCabinet`,`FKClient`,`FKClasse`,`FKGenre`,`FKCie`,`FkPolice`,`FKFinancier`,`FKCodeSousCode`,`Periode`,`FKModule`,`TypePol`,`NoIARD`,`DateOp`,`DateEff`,`DatePeriode`,`DateComHistCreer`,`Code`,`SousCode`,`MontantBrut`,`NonTaxable`,`MontantTaxe`,`TauxTaxe`,`PkProducteur`,`PKUser`,`Reference`,`UpdateDate`)"

        ' Example: MontantBrut 500, NonTaxable 0 and MontantTaxe 25 stage one row with tax -25 and
        ' one with tax 45, a net +20 to the policy's SoldeTax and Solde.
        Dim SqlStr = " (SELECT * FROM " & vbNewLine & _
                        " (SELECT O.`FKSuccursale`, O.`FKCabinet`, O.`FKClient`, O.`FKClasse`, O.`FKGenre`, O.`FKCie`, O.`FkPolice`, O.`FKFinancier`, 29 AS FKCodeSousCode, O.`Periode`, O.`FKModule`, O.`TypePol`, O.`NoIARD`, NOW() AS DateOp, O.`DateEff`, GREATEST(NOW(),O.`DatePeriode`) AS Dateperiode, O.`DateComHistCreer`, 'A' AS `Code`, '-' AS SousCode, (O.`MontantBrut` * -1), (O.`NonTaxable` * -1), (O.`MontantTaxe` * -1), O.`TauxTaxe`, O.`PkProducteur`, 3 AS PKUser, 'Modification du taux de taxe' AS `Reference`, NOW() AS updateDate" & vbNewLine &
"FROM Operation AS O JOIN LstCodeSousCodes AS LCSC ON LCSC.`PKCodeSousCode` = O.`FKCodeSousCode` WHERE DatePeriode >= '2015-01-01' AND MontantBrut <> 0 AND TypePol = 'A' AND TauxTaxe = 5 AND NOT O.`Renverse`" & vbNewLine &
"AND LCSC.`GroupFacture` UNION SELECT O.`FKSuccursale`, O.`FKCabinet`, O.`FKClient`, O.`FKClasse`, O.`FKGenre`, O.`FKCie`, O.`FkPolice`, O.`FKFinancier`, 29 AS FKCodeSousCode, O.`Periode`, O.`FKModule`, O.`TypePol`, O.`NoIARD`, NOW() AS DateOp, O.`DateEff`, GREATEST(NOW(),O.`DatePeriode`) AS Dateperiode, O.`DateComHistCreer`, 'A' AS `Code`, '-' AS SousCode, O.`MontantBrut`, O.`NonTaxable`, ROUND((O.`MontantBrut` - O.`NonTaxable`) * 0.09,2), 9 AS `TauxTaxe`, O.`PkProducteur`, 3 AS PKUser, 'Modification du taux de taxe' AS `Reference`, NOW() AS updateDate" & vbNewLine &
"FROM Operation AS O JOIN LstCodeSousCodes AS LCSC ON LCSC.`PKCodeSousCode` = O.`FKCodeSousCode`" & vbNewLine &
"WHERE DatePeriode >= '2015-01-01' AND MontantBrut <> 0 AND TypePol = 'A' AND TauxTaxe = 5 AND NOT O.`Renverse`" & vbNewLine &
"AND LCSC.`GroupFacture` ORDER BY FKClient, FkPolice, TauxTaxe) AS O);"

        Dim InsertOperation As String = "(SELECT `FKSuccursale`,`FKCabinet`,`FKClient`,`FKClasse`,`FKGenre`,`FKCie`,`FkPolice`,`FKFinancier`,`FKCodeSousCode`,`Periode`,`FKModule`,`TypePol`,`NoIARD`,`DateOp`,`DateEff`,`DatePeriode`,`DateComHistCreer`,`Code`,`SousCode`,`MontantBrut`,`NonTaxable`,`MontantTaxe`,`TauxTaxe`,`PkProducteur`,`PKUser`,`Reference`,`UpdateDate` FROM OperationApresJanvier);"

        Dim RepercusiondeTaxe As String = "UPDATE Polices AS P JOIN (SELECT OAJ.FKCLient, OAJ.FkPolice, SUM(OAJ.MontantTaxe) AS MontantTaxe FROM OperationApresJanvier AS OAJ GROUP BY OAJ.FKClient, OAJ.FkPolice) AS OAJ ON OAJ.FKClient = P.FKFicheClient AND OAJ.FkPolice = P.PoliceNum SET P.SoldeTax = P.SoldeTax + OAJ.MontantTaxe, P.Solde = P.Solde + OAJ.MontantTaxe"

        G_DBConnection.ExecuteNonQueryDistant(CreateOperationApres & _
                                              String.Format(InsertOpertionApres & SqlStr, "OperationApresJanvier"))
        ' The staging table lets this update sum only the new rows before they are mixed into
        ' Operation, so it must run before the copy below.
        G_DBConnection.ExecuteNonQueryDistant(RepercusiondeTaxe)


        G_DBConnection.ExecuteNonQueryDistant(String.Format(InsertOpertionApres & InsertOperation, "Operation"))

        'Check if CheckForMising have a receipt
        CheckForMissingReceipt()

    End Sub

    ''' <summary>
    ''' Covers agency operations at rate 5 on or after the cutoff in subcodes flagged
    ''' GroupEncaisser. Each keeps taxable premium plus tax fixed and re-splits it at 9 %: new
    ''' premium = ROUND(total / 1.09, 2) and new tax = total - new premium. The differences move
    ''' Polices.SoldePrime and SoldeTax, are applied in place to the operations, and commissions are
    ''' recomputed. Solde is left alone because the two differences cancel.
    ''' </summary>
    Private Shared Sub CorrectionOperEncaissementApres()

        Dim CreateTableOper As String = "CREATE TABLE `OperEncaissementJanvier` (`PKOperEncaissementJanvier` INT(11) NOT NULL AUTO_INCREMENT, `FKOperation` INT(11), `FKClient` INT(11), `FKPolice` INT(11), `Montant` DECIMAL(12,2), `MontantTaxe` DECIMAL(12,2), `TotalPrimeTaxe` DECIMAL(12,2), `NewMontantPrime` DECIMAL(12,2), `NewMontantTaxe` DECIMAL(12,2), `DiffPrime` DECIMAL(12,2), `DiffTaxe` DECIMAL(12,2), PRIMARY KEY (`PKOperEncaissementJanvier`), INDEX (`FKOperation`));"
        Dim InsertIntoTable As String = "INSERT INTO OperEncaissementJanvier (FKOperation,FKClient,FKPolice,Montant,MontantTaxe,TotalPrimeTaxe,NewMontantPrime,NewMontantTaxe)"
        ' Example: taxable 1000 plus tax 50 makes 1050, re-split into premium 963.30 and tax
        ' 86.70, so DiffPrime is -36.70 and DiffTaxe +36.70.
        Dim SelectNewTaxe As String = "(SELECT O.`PkOperation`, O.FKClient, O.FkPolice, (O.MontantBrut - O.NonTaxable) AS Montant, O.`MontantTaxe`, (O.MontantBrut - O.NonTaxable + O.`MontantTaxe`) AS PrimeTaxe, ROUND((O.MontantBrut - O.NonTaxable + O.`MontantTaxe`) / 1.09,2) AS NewMontantPrime,(O.MontantBrut - O.NonTaxable + O.`MontantTaxe`) - ROUND((O.MontantBrut - O.NonTaxable + O.`MontantTaxe`) / 1.09,2) AS NewMontantTaxe FROM Operation AS O JOIN LstCodeSousCodes AS LCSC ON LCSC.`PKCodeSousCode` = O.`FKCodeSousCode` " & _
                                                "WHERE DatePeriode >= '2015-01-01' AND MontantBrut <> 0 AND TypePol = 'A' AND TauxTaxe = 5 AND NOT O.`Renverse` AND LCSC.`GroupEncaisser`);"
        Dim UpdateTheDiff As String = "UPDATE OperEncaissementJanvier SET DiffPrime = NewMontantPrime - Montant, DiffTaxe = NewMontantTaxe - MontantTaxe;"

        G_DBConnection.ExecuteNonQueryDistant(CreateTableOper & InsertIntoTable & SelectNewTaxe & UpdateTheDiff)

        Dim UpdatePolice As String = "UPDATE Polices AS P JOIN (SELECT FKClient, FKPolice, SUM(DiffPrime) AS DiffBrut, SUM(DiffTaxe) AS DiffTaxe FROM OperEncaissementJanvier GROUP BY FKClient, FKPolice) AS MV ON MV.FKClient = P.FKFicheClient AND MV.FKPolice = P.PoliceNum SET P.SoldePrime = P.SoldePrime + MV.DiffBrut, P.SoldeTax = P.SoldeTax + MV.DiffTaxe;"
        Dim UpdateOperation As String = "UPDATE Operation AS O JOIN OperEncaissementJanvier AS OEJ ON OEJ.FKOperation = O.PkOperation SET O.MontantBrut = O.MontantBrut + OEJ.DiffPrime, O.MontantTaxe = O.MontantTaxe + OEJ.DiffTaxe;"

        G_DBConnection.ExecuteNonQueryDistant(UpdatePolice & UpdateOperation)

        ' Company and producer commissions are recomputed from the corrected MontantBrut and the
        ' stored rates; the user commission keeps its old value.
        Dim UpdateCommission As String = "UPDATE Operation AS O JOIN OperEncaissementJanvier AS OEJ ON OEJ.FKOperation = O.PkOperation SET O.MontantComiComp = ROUND(O.MontantBrut * O.TauxComiComp / 100,2), MontantComiProd = ROUND(ROUND(O.MontantBrut * O.TauxComiComp / 100,2) * O.TauxComiProd / 100,2);"
        G_DBConnection.ExecuteNonQueryDistant(UpdateCommission)

    End Sub

    ''' <summary>
    ''' Switches the stored rate from 5 to 9 in policies, genres and classes in one batch; it is the
    ''' last step because the others select on rate 5.
    ''' </summary>
    Private Shared Sub MiseAJourTauxTaxe()

        Dim UpdatePoliceTaxe As String = "UPDATE Polices SET TaxeTaux = 9 WHERE TaxeTaux = 5;"
        Dim UpdateGenreTaxe As String = "UPDATE Genres SET TauxTaxe = 9 WHERE TauxTaxe = 5;"
        Dim UpdateClassesTaxe As String = "UPDATE Classes SET TauxTaxe = 9 WHERE TauxTaxe = 5;"

        G_DBConnection.ExecuteNonQueryDistant(UpdatePoliceTaxe & UpdateGenreTaxe & UpdateClassesTaxe)

    End Sub


End Class
