' Keeps invoice print codes and print requests in step, and builds new invoice rows from a client
' file and one of its policies. ChangeCodeImpression rewrites the print code of the matching
' invoice, then either completes an existing FacturePrint request or queues a new one through
' PrintDemanded. SaveFacture reads the branch, client, insured and policy rows and fills a
' column-to-value dictionary. It inserts that dictionary into Factures, then sets NoFacture
' afterwards, because the default number is the new row's key. All database access goes through
' the shared mEvroren.G_DBConnection.
Imports BelmeRen

Public Module Facture

    ''' <summary>
    ''' The count query guards the update, so an unknown invoice number simply leaves Factures
    ''' untouched. The print step below runs either way.
    ''' </summary>
    Public Sub ChangeCodeImpression(factureID As String, codeImp As CodeImp, FKSucc As Integer, FKFicheClient As Integer, FKFacturePrint As Integer, UserID As Integer, FormName As String)
        Dim result As Integer
        ' A Nothing factureID is turned into an empty string before escaping, so the query then
        ' looks for NoFacture = '' within the given branch and client file.
        Dim request As String = String.Format("SELECT COUNT(*) FROM Factures WHERE NoFacture = '{0}' AND FKSucc = {1} AND FkFicheClient = {2}", MySql.Data.MySqlClient.MySqlHelper.EscapeString(If(factureID, String.Empty)), FKSucc, FKFicheClient)
        result = CInt(mEvroren.G_DBConnection.GetDataScalar(request))

        If result > 0 Then
            request = String.Format("UPDATE Factures SET CodeImp = '{0}' WHERE NoFacture = '{1}' AND FKSucc = {2} AND FkFicheClient = {3}", codeImp.ToString(), MySql.Data.MySqlClient.MySqlHelper.EscapeString(If(factureID, String.Empty)), FKSucc, FKFicheClient)
            mEvroren.G_DBConnection.ExecuteNonQueryDistant(request)
        End If
        ' A non-zero FKFacturePrint names a pending print request, which is only flagged
        ' Completed. Zero means none exists, so a new request row is inserted for this invoice.
        If FKFacturePrint <> 0 Then
            mEvroren.G_DBConnection.ExecuteNonQueryDistant("UPDATE FacturePrint SET Completed = 1 WHERE PKFacturePrint = " & FKFacturePrint)
        Else
            PrintDemanded(factureID, codeImp, UserID, FormName, FKFicheClient)
        End If

    End Sub

    ''' <summary>
    ''' Builds one FacturePrint row from its arguments, with every value passed as text, and returns
    ''' what Insert returns for it.
    ''' </summary>
    Public Function PrintDemanded(factureID As String, codeImp As CodeImp, UserID As Integer, FormName As String, FKFicheClient As Integer) As Integer
        Dim values As New Dictionary(Of String, String)
        values.Add("FKEmployer", UserID.ToString)
        values.Add("FKFicheClient", FKFicheClient.ToString)
        ' Stores the numeric value of codeImp. For example, a member whose value is 2 is written
        ' as "2".
        values.Add("FKFacturePrintType", CInt(codeImp).ToString)
        values.Add("NoFacture", factureID)
        values.Add("NomForm", FormName)
        Return mEvroren.G_DBConnection.Insert("FacturePrint", values)
    End Function

    ''' <summary>
    ''' rowFicheClient must carry FKSucc, FKClient, FKAssure, PKFicheClient, FKCabinet, FKModule and
    ''' FKLangue, and codes needs at least two entries. The return value is the invoice number that
    ''' ends up stored in NoFacture.
    ''' </summary>
    Public Function SaveFacture(ByRef rowFicheClient As DataRow, ByRef user As cEmployee, pKPolice As Integer, codeImpression As String,
                                 soldeTotal As Decimal, primeTermTotal As Decimal, nonTaxableTotal As Decimal,
                                 montantTaxeTotal As Decimal, honTotal As Decimal, codes As List(Of String),
                                 ByRef notes As String, ByRef tauxTaxe As Decimal, fraisDivers As Double, Optional noFacture As String = "") As String
        Dim result As String = "0"
        Dim dico As New Dictionary(Of String, String)
        Dim importDate = mEvroren.G_DBConnection.GetCurrentDateTime()
        Dim succursales As cEvrorenDataTable = mEvroren.G_DBConnection.GetDataTable("Select FactureCliAssu, NomCourtFR, NomCourtEN, Adresse1, Adresse2, MsgEnTeteFR, MsgEnTeteEN, TelFax, TelBurreau, TelSansFrais, MemoFR, MemoEN From Succursales where ID =" & rowFicheClient("FKSucc").ToString, False)
        Dim clients As cEvrorenDataTable = mEvroren.G_DBConnection.GetDataTable("Select PKClient, Prenom, AttDe, Nom, Rue, App, Ville, Province, CodePostal, IF(ShowRemarqueInFacture, Remarque, '') AS RemarqueFact From Clients where PKClient =" & rowFicheClient("FKClient").ToString, False)
        Dim assures As cEvrorenDataTable
        assures = mEvroren.G_DBConnection.GetDataTable("Select PKClient, Prenom, AttDe, Nom, Rue, App, Ville, Province, CodePostal, IF(ShowRemarqueInFacture, Remarque, '') AS RemarqueFact From Clients where PKClient =" & rowFicheClient("FKAssure").ToString, False)
        ' Takes the first policy with this PoliceNum in this client file, so such a row must exist
        ' before the call. Its FKMode then drives both TypePol and the amount branch further down.
        Dim rowPolice As DataRow = mEvroren.G_DBConnection.GetDataTable("SELECT FKMode, NoPolice, FKEmployer, FKGenre, PoliceNum, DateEffective, DateEcheance FROM Polices WHERE PoliceNum = " & pKPolice.ToString & " AND FKFicheClient = " & rowFicheClient("PKFicheClient").ToString, False).Rows(0)
        Dim TypePol As String = mEvroren.G_DBConnection.GetDataScalar("SELECT CodeFR FROM LstMode WHERE PKMode = " & rowPolice("FKMode").ToString).ToString


        ' With no insured row, the insured side reuses the client's table. Billing to "Assurer"
        ' and every Assurer* field then repeat the client.
        If assures.Rows.Count = 0 Then
            assures = clients
        End If

        'Exemplaire
        dico.Add("FKCabinet", rowFicheClient("FKCabinet").ToString)
        dico.Add("FKSucc", rowFicheClient("FKSucc").ToString)
        dico.Add("FkFicheClient", rowFicheClient("PKFicheClient").ToString)
        dico.Add("PKUser", user.ID.ToString)
        dico.Add("NoPolice", rowPolice("NoPolice").ToString)
        dico.Add("FKProducteur", rowPolice("FKEmployer").ToString)
        dico.Add("PKPolice", pKPolice.ToString)
        dico.Add("FKGenre", rowPolice("FKGenre").ToString)
        dico.Add("DateEff", CDate(rowPolice("DateEffective")).ToMysqlDateTimeString())
        dico.Add("DateEch", CDate(rowPolice("DateEcheance")).ToMysqlDateTimeString())
        dico.Add("CodeImp", codeImpression)
        dico.Add("Module", rowFicheClient("FKModule").ToString)
        dico.Add("TypePol", TypePol)
        dico.Add("DateFact", importDate.ToMysqlDateTimeString())
        dico.Add("Code", codes(0))
        dico.Add("SousCode", codes(1))
        dico.Add("FKCodesousCode", CodeSousCode.GetCodeSousCodePK(codes(0), codes(1)).ToString)
        ' The instalment and payment-option columns always get the same fixed defaults here;
        ' nothing passed to this method feeds them.
        dico.Add("IntM", "0")
        dico.Add("IntA", "0")
        dico.Add("DatePremierCheque", "1753-1-1")
        dico.Add("OptionPaiment", "No")
        dico.Add("OptionHon", "No")
        dico.Add("OptionAcompte", "No")
        dico.Add("Montant2Versement", "0")
        dico.Add("Montant3Versement", "0")
        dico.Add("Montant6Versement", "0")
        dico.Add("Montant12Versement", "0")
        dico.Add("Frais3Versement", "0")
        dico.Add("Frais6Versement", "0")
        dico.Add("Frais12Versement", "0")
        dico.Add("OptionPaiementLigne11", "")
        dico.Add("OptionPaiementLigne12", "")
        dico.Add("OptionPaiementLigne2", "")
        dico.Add("OptionPaiementLigne3", "")
        dico.Add("Commentaire", notes.Trim())
        dico.Add("Notes", "")

        'Information sur le courtier
        dico.Add("Memo", succursales.Rows(0)("Memo" & CType(CInt(rowFicheClient("FKLangue")), e_LangueCode).ToString).ToString)
        dico.Add("NomCourtier", succursales.Rows(0)("NomCourt" & CType(CInt(rowFicheClient("FKLangue")), e_LangueCode).ToString).ToString)
        dico.Add("RueCourtier", succursales.Rows(0)("Adresse1").ToString)
        dico.Add("VilleCourtier", succursales.Rows(0)("Adresse2").ToString)
        dico.Add("MessageEnteteCourtier", succursales.Rows(0)("MsgEnTete" & CType(CInt(rowFicheClient("FKLangue")), e_LangueCode).ToString).ToString)
        dico.Add("FaxCourtier", succursales.Rows(0)("TelFax").ToString)
        dico.Add("TelCourtier", succursales.Rows(0)("TelBurreau").ToString)
        dico.Add("TelSansFraisCourtier", succursales.Rows(0)("TelSansFrais").ToString)

        'Adresse de paiement
        dico.Add("AttDe", clients.Rows(0)("AttDe").ToString)
        Dim strAddSecClient As String = ""
        Dim strAddSecAssure As String = ""
        ' When the client uses a secondary billing address, "Sec" is appended to the Rue, App,
        ' Ville, Province and CodePostal column names read below. The insured gets the same check
        ' independently.
        If mEvroren.G_DBConnection.AddressFactureSecondaire(CInt(clients(0)("PKClient"))) Then
            strAddSecClient = "Sec"
        End If
        If mEvroren.G_DBConnection.AddressFactureSecondaire(CInt(assures(0)("PKClient"))) Then
            strAddSecAssure = "Sec"
        End If

        ' Only the exact value "Assurer" bills the insured; any other value, including an empty
        ' one, bills the client.
        If succursales.Rows(0)("FactureCliAssu").ToString <> "Assurer" Then
            dico.Add("Nom", Trim(clients.Rows(0)("Prenom").ToString & " " & clients.Rows(0)("Nom").ToString))
            dico.Add("Rue", Trim(clients.Rows(0)("Rue" & strAddSecClient).ToString & " " & clients.Rows(0)("App" & strAddSecClient).ToString))
            dico.Add("Ville", clients.Rows(0)("Ville" & strAddSecClient).ToString)
            dico.Add("Province", clients.Rows(0)("Province" & strAddSecClient).ToString)
            dico.Add("CodePostal", clients.Rows(0)("CodePostal" & strAddSecClient).ToString)
            dico.Add("RemarqueFact", clients(0)("RemarqueFact").ToString)
        Else
            dico.Add("Nom", Trim(assures.Rows(0)("Prenom").ToString & " " & assures.Rows(0)("Nom").ToString))
            dico.Add("Rue", Trim(assures.Rows(0)("Rue" & strAddSecAssure).ToString & " " & assures.Rows(0)("App" & strAddSecAssure).ToString))
            dico.Add("Ville", assures.Rows(0)("Ville" & strAddSecAssure).ToString)
            dico.Add("Province", assures.Rows(0)("Province" & strAddSecAssure).ToString)
            dico.Add("CodePostal", assures.Rows(0)("CodePostal" & strAddSecAssure).ToString)
            dico.Add("RemarqueFact", assures(0)("RemarqueFact").ToString)
        End If

        'L'adresse du client
        dico.Add("ClientNom", Trim(clients.Rows(0)("Prenom").ToString & " " & clients.Rows(0)("Nom").ToString))
        dico.Add("ClientRue", Trim(clients.Rows(0)("Rue" & strAddSecClient).ToString & " " & clients.Rows(0)("App" & strAddSecClient).ToString))
        dico.Add("ClientVille", clients.Rows(0)("Ville" & strAddSecClient).ToString)
        dico.Add("ClientProvince", clients.Rows(0)("Province" & strAddSecClient).ToString)
        dico.Add("ClientCodePostal", clients.Rows(0)("CodePostal" & strAddSecClient).ToString)
        dico.Add("ClientRemarque", clients.Rows(0)("RemarqueFact").ToString)

        dico.Add("AssurerNom", Trim(assures.Rows(0)("Prenom").ToString & " " & assures.Rows(0)("Nom").ToString))
        dico.Add("AssurerRue", Trim(assures.Rows(0)("Rue" & strAddSecAssure).ToString & " " & assures.Rows(0)("App" & strAddSecAssure).ToString))
        dico.Add("AssurerVille", assures.Rows(0)("Ville" & strAddSecAssure).ToString)
        dico.Add("AssurerProvince", assures.Rows(0)("Province" & strAddSecAssure).ToString)
        dico.Add("AssurerCodePostal", assures.Rows(0)("CodePostal" & strAddSecAssure).ToString)
        dico.Add("AssurerRemarque", assures.Rows(0)("RemarqueFact").ToString)
        ' Unlike AssurerNom, each name part is trimmed before joining, so padding stored inside
        ' Prenom or Nom is dropped too.
        dico.Add("NomAssure", (assures.Rows(0)("Prenom").ToString.Trim() + " " + assures.Rows(0)("Nom").ToString.Trim()).Trim())

        'Les montants
        dico.Add("HonTotal", honTotal.ToString)
        ' Detailed amounts are kept only for policies whose mode is g_PKAgence. For example,
        ' primeTermTotal 1000 and nonTaxableTotal 200 give Taxable 800. Other modes zero every
        ' amount except Total.
        If EvrorenCInt(rowPolice("FKMode"), 0) = g_PKAgence Then
            dico.Add("Montant", primeTermTotal.ToString)
            dico.Add("TaxeMontan", montantTaxeTotal.ToString)
            dico.Add("TaxeTaux", tauxTaxe.ToString)
            dico.Add("Taxable", (primeTermTotal - nonTaxableTotal).ToString)
            dico.Add("Total", soldeTotal.ToString)
            dico.Add("MontantTotal", primeTermTotal.ToString)
            dico.Add("TaxeTotal", montantTaxeTotal.ToString)
            dico.Add("TaxableTotal", (primeTermTotal - nonTaxableTotal).ToString)
        Else
            dico.Add("Montant", "0")
            dico.Add("TaxeMontan", "0")
            dico.Add("TaxeTaux", "0")
            dico.Add("Taxable", "0")
            dico.Add("Total", soldeTotal.ToString)
            dico.Add("MontantTotal", "0")
            dico.Add("TaxeTotal", "0")
            dico.Add("TaxableTotal", "0")
        End If
        dico.Add("FDMontant", fraisDivers.ToString)

        ' Insert gives back the new PKFacture, which is kept as text so it can double as the
        ' invoice number.
        result = mEvroren.G_DBConnection.Insert("Factures", dico).ToString

        ' NoFacture is filled in by a second update on the new key. If Insert returns 4512 and no
        ' number is given, NoFacture becomes "4512" and that is returned. A given "A-77" is stored
        ' and returned instead.
        If Not noFacture.IsNullOrEmpty Then
            mEvroren.G_DBConnection.Update("Factures", New List(Of String) From {"NoFacture"}, New List(Of String) From {noFacture.ToString}, "PKFacture =" + result.ToString, False)
            result = noFacture
        Else
            mEvroren.G_DBConnection.Update("Factures", New List(Of String) From {"NoFacture"}, New List(Of String) From {result.ToString}, "PKFacture =" + result.ToString, False)
        End If

        SaveFacture = result
    End Function
End Module
