' Builds and stores an invoice row in Factures for one policy, using the client file row, its
' branch, the client, the policy's insured and the amounts on this control. SaveFacture reads
' those records and chooses primary or secondary address columns for each person. It fills a
' key/value dictionary for the database layer to insert, and the branch's FactureCliAssu setting
' decides who is billed. When a non-commissionable amount is entered, a dictionary copied partway
' through becomes a second invoice with the same NoFacture, and the tax is split between the two.
' Totals depend on fields such as m_Taxe, m_HonMontantTotal, m_FDMontantTotal and listeMultiAnnee
' being set before the call.
Partial Public Class ucPoliceAddEdit
    Inherits System.Windows.Forms.UserControl
    Implements ICloneable

    ''' <summary>
    ''' Returns the key that Insert returns for the main invoice, as a string. Codes must hold at
    ''' least two entries: code, then sub-code. NoFacture is passed by value, so any number assigned
    ''' here is not seen by the caller.
    ''' </summary>
    Private Function SaveFacture(PKPolice As Integer, NomAssure As String, SalutationAssu As String, CodeImpression As String, SoldeTotal As Decimal, PrimeTermTotal As Decimal, NonTaxableTotal As Decimal, MontantTaxeTotal As Decimal, HonTotal As Decimal, NoFacture As Integer, Codes As List(Of String), ByRef Notes As String) As String
        'Façon de sauvegarder la facture, doit utiliser le même code que la
        Dim NumDocument As String = "0"
        Dim ListeValue As New Dictionary(Of String, Object)
        Dim ListeValueSecond As New Dictionary(Of String, Object)
        Dim InteretMensuel As Double
        ' The invoice date comes from the database server's clock, not the workstation's.
        Dim DateNow As Date = mEvroren.EvrorenCDate(mEvroren.G_DBConnection.GetDataScalar("Select Now()"))
        ' This query and the next two read Rows(0) with no row check, so each must return at least
        ' one row or the method throws before anything is inserted.
        Dim DtCabinet As cEvrorenDataTable = mEvroren.G_DBConnection.GetDataTable("Select * From Succursales where ID =" & m_RowFicheClient.Item("FKSucc").ToString, False)
        Dim DbdAssure As cEvrorenDataTable = mEvroren.G_DBConnection.GetDataTable("Select C.*, IF(C.ShowRemarqueInFacture,C.Remarque,'') AS RemarqueFact, LS.DescFR, LS.DescEN From Clients AS C LEFT JOIN LstSalutation as LS on LS.`Code` = C.CodeSalut where PKClient =" & m_RowFicheClient.Item("FKClient").ToString, False)
        ' The insured is the client the policy points to through FKAssure, found by client file
        ' and policy number. It can differ from the file's own client in DbdAssure.
        Dim dt As cEvrorenDataTable = mEvroren.G_DBConnection.GetDataTable("SELECT C.*, IF(C.ShowRemarqueInFacture,C.Remarque,'') AS RemarqueFact, LS.DescFR, LS.DescEN FROM Clients AS C LEFT JOIN LstSalutation AS LS ON LS.`Code` = C.CodeSalut WHERE PKClient =(SELECT FKAssure FROM Polices WHERE FKFicheClient=" & m_RowFicheClient.Item("PKFicheClient").ToString & " AND PoliceNum=" & PKPolice.ToString & ");", False)
        Dim sSecAdrProd As String = ""
        Dim sSecAdrAssu As String = ""
        ' The "Sec" suffix switches the Rue, App, Ville, Province and CodePostal lookups below to
        ' the secondary address columns. The client and the insured each get their own suffix.
        If mEvroren.G_DBConnection.AddressFactureSecondaire(CInt(m_RowFicheClient.Item("FKClient"))) Then sSecAdrProd = "Sec"
        If mEvroren.G_DBConnection.AddressFactureSecondaire(CInt(dt.Rows(0).Item("PKClient"))) Then sSecAdrAssu = "Sec"
        Dim HonTotaux As Decimal
        Dim TauxCommProd As Decimal
        Dim MontantCommProd As Decimal

        'dt, Information sur l'assuré
        If dt.Rows(0).Item("CodePostal" & sSecAdrAssu).ToString.Trim = "" Then 'Si le payeur n'a aucune information sur son code postal remplacer par les infos du client
            ' Only the in-memory insured row is changed, so a blank insured address falls back to
            ' the client's address on this invoice alone.
            dt.Rows(0).Item("Rue" & sSecAdrAssu) = DbdAssure.Rows(0).Item("Rue" & sSecAdrProd).ToString()
            dt.Rows(0).Item("App" & sSecAdrAssu) = DbdAssure.Rows(0).Item("App" & sSecAdrProd).ToString()
            dt.Rows(0).Item("Ville" & sSecAdrAssu) = DbdAssure.Rows(0).Item("Ville" & sSecAdrProd).ToString()
            dt.Rows(0).Item("Province" & sSecAdrAssu) = DbdAssure.Rows(0).Item("Province" & sSecAdrProd).ToString()
            dt.Rows(0).Item("CodePostal" & sSecAdrAssu) = DbdAssure.Rows(0).Item("CodePostal" & sSecAdrProd).ToString()
        End If
        'Information sur la base de donnée (GERE)
        ListeValue.Add("FKCabinet", mEvroren.EvrorenCInt(m_RowFicheClient.Item("FKCabinet"), 0))
        ListeValue.Add("FKSucc", mEvroren.EvrorenCInt(m_RowFicheClient.Item("FKSucc"), 0))
        ListeValue.Add("NoPolice", txtNoPol.Text)
        ListeValue.Add("FkFicheClient", mEvroren.EvrorenCInt(m_RowFicheClient.Item("PKFicheClient"), 0))
        ListeValue.Add("PKUser", m_user.ID)
        'Information Provenant de la GUI
        ListeValue.Add("FKProducteur", cbProducteur.SelectedValue)
        ListeValue.Add("PKPolice", PKPolice)
        ListeValue.Add("FKGenre", cbGEnre.SelectedValue)
        ListeValue.Add("CodeImp", CodeImpression)
        ListeValue.Add("Module", mEvroren.EvrorenCInt(m_RowFicheClient.Item("FKModule"), 0))
        ' The print type always stores the French code of the selected mode.
        ListeValue.Add("TypePol", CType(cbMode.SelectedItem, DataRowView)("CodeFR"))
        ListeValue.Add("DateEff", ucddcDateDebut.DateInMySqlString)
        ListeValue.Add("DateEch", ucddcDateFin.DateInMySqlString)
        ListeValue.Add("DateFact", DateNow)
        ListeValue.Add("Code", Codes.Item(0))
        ListeValue.Add("SousCode", Codes.Item(1))
        ' The sub-code key is looked up from the same two code strings stored just above.
        ListeValue.Add("FKCodesousCode", CodeSousCode.GetCodeSousCodePK(Codes.Item(0), Codes.Item(1)))
        InteretMensuel = CType(DtCabinet(0)("TauxInteret"), Double)
        ' Commas are replaced with dots so the rate is written with a dot decimal separator under
        ' any culture. For example, a monthly rate of 1,5 gives IntM "1.5" and IntA "18".
        ListeValue.Add("IntM", InteretMensuel.ToString.Replace(",", "."))
        ListeValue.Add("IntA", (InteretMensuel * 12).ToString.Replace(",", "."))
        ListeValue.Add("DatePremierCheque", "1753-1-1")
        ' The instalment fields are always stored empty or at zero, since this invoice carries no
        ' payment plan.
        ListeValue.Add("OptionPaiment", "No")
        ListeValue.Add("OptionHon", "No")
        ListeValue.Add("OptionAcompte", "No")
        ListeValue.Add("Montant2Versement", 0)
        ListeValue.Add("Montant3Versement", 0)
        ListeValue.Add("Montant6Versement", 0)
        ListeValue.Add("Montant12Versement", 0)
        ListeValue.Add("Frais3Versement", 0)
        ListeValue.Add("Frais6Versement", 0)
        ListeValue.Add("Frais12Versement", 0)
        ListeValue.Add("OptionPaiementLigne11", String.Empty)
        ListeValue.Add("OptionPaiementLigne12", String.Empty)
        ListeValue.Add("OptionPaiementLigne2", String.Empty)
        ListeValue.Add("OptionPaiementLigne3", String.Empty)
        ListeValue.Add("Commentaire", Notes.Trim)
        ' The language enum name, upper-cased, is used as a column suffix to pick the branch texts
        ' (Notes, Memo, NomCourt, MsgEnTete) and the salutation column (Desc) in the client's
        ' language.
        Dim Lang As String = CType(CInt(m_RowFicheClient.Item("FKLangue")), e_LangueCode).ToString.ToUpper
        ListeValue.Add("Notes", DtCabinet(0).Item("Notes" & Lang).ToString.Trim)
        ListeValue.Add("Memo", DtCabinet(0).Item("Memo" & Lang).ToString.Trim)
        ListeValue.Add("NomCourtier", DtCabinet.Rows(0).Item("NomCourt" & Lang))
        ListeValue.Add("MessageEnteteCourtier", DtCabinet.Rows(0).Item("MsgEnTete" & Lang))
        ListeValue.Add("RueCourtier", DtCabinet.Rows(0).Item("Adresse1"))
        ListeValue.Add("VilleCourtier", DtCabinet.Rows(0).Item("Adresse2"))
        ListeValue.Add("FaxCourtier", DtCabinet.Rows(0).Item("TelFax"))
        ListeValue.Add("TelCourtier", DtCabinet.Rows(0).Item("TelBurreau"))
        ListeValue.Add("TelSansFraisCourtier", DtCabinet.Rows(0).Item("TelSansFrais"))
        ListeValue.Add("AttDe", DbdAssure.Rows(0).Item("AttDe").ToString)
        ListeValue.Add("SalutClient", DbdAssure.Rows(0).Item("Desc" & Lang).ToString)
        ' The branch setting chooses the payer: "Assurer" bills the insured, and any other value
        ' bills the file's client. The Client* and Assurer* blocks below are filled in both cases.
        If DtCabinet.Rows(0).Item("FactureCliAssu").ToString = "Assurer" Then
            'Information sur le payeur
            ListeValue.Add("Nom", Trim(dt.Rows(0).Item("Prenom").ToString & " " & dt.Rows(0).Item("Nom").ToString))
            ListeValue.Add("Rue", Trim(dt.Rows(0).Item("Rue" & sSecAdrAssu).ToString & " " & dt.Rows(0).Item("App" & sSecAdrAssu).ToString))
            ListeValue.Add("Ville", dt.Rows(0).Item("Ville" & sSecAdrAssu))
            ListeValue.Add("Province", dt.Rows(0).Item("Province" & sSecAdrAssu))
            ListeValue.Add("CodePostal", dt.Rows(0).Item("CodePostal" & sSecAdrAssu))
            ListeValue.Add("RemarqueFact", dt(0).Item("RemarqueFact"))
        Else
            'Information sur le payeur
            ListeValue.Add("Nom", Trim(DbdAssure.Rows(0).Item("Prenom").ToString & " " & DbdAssure.Rows(0).Item("Nom").ToString))
            ListeValue.Add("Rue", Trim(DbdAssure.Rows(0).Item("Rue" & sSecAdrProd).ToString & " " & DbdAssure.Rows(0).Item("App" & sSecAdrProd).ToString))
            ListeValue.Add("Ville", DbdAssure.Rows(0).Item("Ville" & sSecAdrProd))
            ListeValue.Add("Province", DbdAssure.Rows(0).Item("Province" & sSecAdrProd))
            ListeValue.Add("CodePostal", DbdAssure.Rows(0).Item("CodePostal" & sSecAdrProd))
            ListeValue.Add("RemarqueFact", DbdAssure(0).Item("RemarqueFact"))
        End If
        'Information sur le client
        ListeValue.Add("ClientNom", Trim(DbdAssure.Rows(0).Item("Prenom").ToString & " " & DbdAssure.Rows(0).Item("Nom").ToString))
        ListeValue.Add("ClientRue", Trim(DbdAssure.Rows(0).Item("Rue" & sSecAdrProd).ToString & " " & DbdAssure.Rows(0).Item("App" & sSecAdrProd).ToString))
        ListeValue.Add("ClientVille", DbdAssure.Rows(0).Item("Ville" & sSecAdrProd))
        ListeValue.Add("ClientProvince", DbdAssure.Rows(0).Item("Province" & sSecAdrProd))
        ListeValue.Add("ClientCodePostal", DbdAssure.Rows(0).Item("CodePostal" & sSecAdrProd))
        ListeValue.Add("ClientRemarque", DbdAssure.Rows(0).Item("RemarqueFact"))
        'Infomation sur l'Assurer
        ListeValue.Add("AssurerNom", Trim(dt.Rows(0).Item("Prenom").ToString & " " & dt.Rows(0).Item("Nom").ToString))
        ListeValue.Add("AssurerRue", Trim(dt.Rows(0).Item("Rue" & sSecAdrAssu).ToString & " " & dt.Rows(0).Item("App" & sSecAdrAssu).ToString))
        ListeValue.Add("AssurerVille", dt.Rows(0).Item("Ville" & sSecAdrAssu))
        ListeValue.Add("AssurerProvince", dt.Rows(0).Item("Province" & sSecAdrAssu))
        ListeValue.Add("AssurerCodePostal", dt.Rows(0).Item("CodePostal" & sSecAdrAssu))
        ListeValue.Add("AssurerRemarque", dt.Rows(0).Item("RemarqueFact"))
        'Information sur la salutations du payeur 

        ListeValue.Add("SalutAssure", SalutationAssu)
        'Information sur la salutations de l'Assurer
        ListeValue.Add("NomAssure", NomAssure)
        ' Dictionary.Add throws if a key already exists. Because the copy takes every key present
        ' at this point, the second invoice repeats the header and address data but gets none of
        ' the fee, commission or amount keys added later.
        If nbMontantNonCommision.Visible AndAlso nbMontantNonCommision.Value <> 0 Then
            'Sauvegarde des deux factures si on a en MultiLigneHonoraire
            ListeValueSecond = New Dictionary(Of String, Object)(ListeValue)
            ListeValueSecond.Add("MontantNonComish", nbMontantNonCommision.Value)
        End If

        ' Fees are computed into the main invoice dictionary only, and only when the policy does
        ' not ignore fees.
        If Not GetIgnorerHonPolice() Then
            GetHonnoraire(ListeValue, Nothing)
        End If

        'Si multi année, le Hon Doit être modifier.
        If listeMultiAnnee.Count > 0 Then
            'Si le payeur doit avoir les hon
            ListeValue.Add("HonTotal", IIf(GetIgnorerHonPolice(), 0, m_HonMultiLigneMontantTotal))
        Else
            ListeValue.Add("HonTotal", IIf(GetIgnorerHonPolice(), 0, m_HonMontantTotal))
        End If

        If txtCommissionProd.Visible Then
            MontantCommProd = txtCommissionProd.Value
        End If
        'Taux de la commission 
        Dim MontantComm As Decimal
        ' If the commission panel is shown, the producer rate stays 0 and the amount is the second
        ' item of m_CommissionMontant, or 0 when that is Nothing.
        If uchcCommission.Visible Then
            HonTotaux = 0
            TauxCommProd = 0
            If m_CommissionMontant Is Nothing Then
                MontantComm = 0
            Else
                MontantComm = m_CommissionMontant.Item(1)
            End If
        Else
            ' For example, a producer share of 50 and a commission rate of 10 give TauxCommProd 5.
            ' With m_Commission at 200, MontantComm is 200 × 50 / 100 = 100.
            TauxCommProd = CDec(Math.Round(CDbl(MontantCommProd * txtCommission.Value) / 100, 5))
            MontantComm = Math.Round(m_Commission * (MontantCommProd / 100), 2)
        End If
        ' Uncollected producer commission is recorded only when that check passes and the amount
        ' is not zero.
        If VerifSiComProdNonCollecter() Then
            If MontantComm <> 0 Then
                ListeValue.Add("TauxComiProd", TauxCommProd)
                ListeValue.Add("MontantComiProdNonCollecter", MontantComm)
            End If
        End If
        ' Premium and tax amounts are written only for the agency mode. Every other mode stores
        ' zero amounts and bills only fees plus m_FD totals.
        If mEvroren.EvrorenCInt(CType(cbMode.SelectedItem, DataRowView)("PKMode"), 0) = mEvroren.g_PKAgence Then
            ListeValue.Add("Montant", txtPrimeTerme.Value)
            ' DeltaTaxe is the part of m_Taxe not caused by the main premium. For example, with
            ' m_Taxe 15, premium 100, non-taxable 0 and a rate of 9, the main tax is 9.00 and
            ' DeltaTaxe is 6. The main invoice then gets 9 and the second invoice gets 6.
            Dim DeltaTaxe As Decimal = m_Taxe - Math.Round((CDec((((txtPrimeTerme.Value - txtNonTax.Value) * txtTaxTPA.Value) / 100))), 2, MidpointRounding.AwayFromZero)
            'If we've multiyearpolice :
            If listeMultiAnnee.Count > 0 Then
                Dim TaxeMulti As Decimal = 0
                For Each obj As ucPoliceMultiAnnee In listeMultiAnnee
                    TaxeMulti += obj.taxe
                Next
                ' For multi-year policies, the main invoice's tax is the sum of the yearly taxes,
                ' and the remainder of m_Taxe goes to DeltaTaxe.
                DeltaTaxe = m_Taxe - TaxeMulti
            End If
            ListeValue.Add("TaxeMontan", m_Taxe - DeltaTaxe)
            ListeValue.Add("TaxeTaux", txtTaxTPA.Value)
            If ListeValueSecond.Count > 0 Then
                ListeValueSecond.Add("TaxeTaux", txtTaxTPA.Value)
                ListeValueSecond.Add("TaxeMontan", DeltaTaxe)
                ListeValueSecond.Add("Taxable", nbMontantNonCommision.Value)
                ' The second invoice's total is the non-commissionable amount plus its share of
                ' the tax.
                ListeValueSecond.Add("Total", nbMontantNonCommision.Value + DeltaTaxe)
                ListeValueSecond.Add("MontantTotal", PrimeTermTotal + nbMontantNonCommision.Value)
                ListeValueSecond.Add("TaxeTotal", MontantTaxeTotal)
                ListeValueSecond.Add("TaxableTotal", PrimeTermTotal + nbMontantNonCommision.Value - NonTaxableTotal)
            End If
            ListeValue.Add("Taxable", txtPrimeTerme.Value - txtNonTax.Value)
            If listeMultiAnnee.Count > 0 Then
                ' The main invoice total adds the premium, its tax share, the fees (zero if
                ' ignored) and the m_FD amount of the matching single or multi-line set.
                ListeValue.Add("Total", txtPrimeTerme.Value + (m_Taxe - DeltaTaxe) + mEvroren.EvrorenCDec(IIf(GetIgnorerHonPolice(), 0, m_HonMultiLigneMontantTotal)) + m_FDMultiLigneMontantTotal)
            Else
                ListeValue.Add("Total", txtPrimeTerme.Value + (m_Taxe - DeltaTaxe) + mEvroren.EvrorenCDec(IIf(GetIgnorerHonPolice(), 0, m_HonMontantTotal)) + m_FDMontantTotal)
            End If
            ' The grand totals passed in by the caller have the non-commissionable amount added,
            ' so both invoices report the same overall figures.
            ListeValue.Add("MontantTotal", PrimeTermTotal + nbMontantNonCommision.Value)
            ListeValue.Add("TaxeTotal", MontantTaxeTotal)
            ListeValue.Add("TaxableTotal", (PrimeTermTotal + nbMontantNonCommision.Value) - NonTaxableTotal)
        Else
            ListeValue.Add("Montant", 0)
            ListeValue.Add("TaxeMontan", 0)
            ListeValue.Add("TaxeTaux", 0)
            ListeValue.Add("Taxable", 0)
            If listeMultiAnnee.Count > 0 Then
                ListeValue.Add("Total", mEvroren.EvrorenCDec(IIf(GetIgnorerHonPolice(), 0, m_HonMultiLigneMontantTotal)) + m_FDMultiLigneMontantTotal)
            Else
                ListeValue.Add("Total", mEvroren.EvrorenCDec(IIf(GetIgnorerHonPolice(), 0, m_HonMontantTotal)) + m_FDMontantTotal)
            End If
            ListeValue.Add("MontantTotal", 0)
            ListeValue.Add("TaxeTotal", 0)
            ListeValue.Add("TaxableTotal", 0)
        End If
        ' A NoFacture of 0 means a new number is needed. The row is inserted first, then its own
        ' key is written back as NoFacture. Otherwise the given number is stored on the new row.
        If NoFacture = 0 Then
            NumDocument = mEvroren.G_DBConnection.Insert("Factures", ListeValue).ToString
            NoFacture = mEvroren.EvrorenCInt(NumDocument, 0)
            mEvroren.G_DBConnection.Update("Factures", New List(Of String)(New String() {"NoFacture"}), New List(Of String)(New String() {NumDocument.ToString}), "PKFacture =" & NumDocument.ToString, False)
        Else
            ListeValue.Add("NoFacture", NoFacture)
            NumDocument = mEvroren.G_DBConnection.Insert("Factures", ListeValue).ToString
        End If
        ' The second invoice is inserted with the same invoice number as the main one, and its
        ' returned key is not used.
        If ListeValueSecond.Count > 0 Then
            ListeValueSecond.Add("NoFacture", NoFacture)
            mEvroren.G_DBConnection.Insert("Factures", ListeValueSecond)
        End If
        ' Only the insured table is cleared and disposed before returning the main invoice key.
        dt.Clear()
        dt.Dispose()
        Return NumDocument
    End Function
End Class
