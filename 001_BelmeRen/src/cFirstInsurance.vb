''' <summary>
''' Loads one invoice's client, insured party and summed amounts for a given NoFacture and file
''' number with one SQL query, keeps the first row, and turns it into query strings for a web
''' console. The constructor runs the query and clears InError only when a row comes back. The
''' getters read a column from that row, returning "No Rows" when nothing was loaded, and can
''' percent-encode the value through GetValue. The three GetFormatedURL functions build a parameter
''' list in a fixed order: the static pairs from BuildStatic, then the DictionUrlBuild keys, then
''' the amounts from BuildMontant, all joined with "&amp;".
''' </summary>
Public Class cFirstInsurance
    ''' <summary>
    ''' The single result row every getter reads; it stays Nothing when the query returned no row.
    ''' </summary>
    Private RowInfo As DataRow
    ''' <summary>
    ''' Starts True and is cleared only by the constructor after it stores a row, so every getter
    ''' falls back to "No Rows" until then.
    ''' </summary>
    Private InError As Boolean = True
    ''' <summary>
    ''' Constant pairs emitted by BuildStatic before any row-based parameter; the first one
    ''' enumerated also carries the ConsoleWeb prefix.
    ''' </summary>
    Private StaticValueURLBuild As Dictionary(Of String, String)
    ''' <summary>
    ''' Maps each URL key to a ChampList field; the GetFormatedURL functions walk it and each
    ''' decides which person's column fills the field.
    ''' </summary>
    Private DictionUrlBuild As Dictionary(Of String, ChampList)
    ''' <summary>
    ''' Maps the amount keys to ChampList fields for BuildMontant; only three of the enum's amount
    ''' members are listed here.
    ''' </summary>
    Private DitioMontantBuild As Dictionary(Of String, ChampList)
    ''' <summary>
    ''' All three dictionaries are filled before the query runs, so they exist even when no row is
    ''' found; only RowInfo and InError depend on the query's result.
    ''' </summary>
    Public Sub New(ByVal NoFacture As String, ByVal MaFC As String)
        StaticValueURLBuild = New Dictionary(Of String, String) From {
            {"ClientID", "0"},
            {"bid", "XXXX"},
            {"pt", "COMMERCIAL"}
        }
        ' The same keys serve the client, insured and business URLs; only the getter chosen for
        ' each ChampList value differs between them.
        DictionUrlBuild = New Dictionary(Of String, ChampList) From {
            {"cid", ChampList.FicheClient},
            {"cn", ChampList.NomComplet},
            {"cnf", ChampList.Nom},
            {"cnl", ChampList.Prenom},
            {"ce", ChampList.Mail},
            {"ca", ChampList.Rue},
            {"cc", ChampList.Ville},
            {"cs", ChampList.Province},
            {"cz", ChampList.CodePostal},
            {"cpr", ChampList.TelCell},
            {"cpb", ChampList.Telephone}
        }
        DitioMontantBuild = New Dictionary(Of String, ChampList) From {
            {"ti", ChampList.PrimeTotal},
            {"tiTax", ChampList.TaxeTotal},
            {"pf", ChampList.FraisTotal}
        }
        Dim Requete As String
        Dim dt As cEvrorenDataTable
        ' Client columns (C) come from P.FKClient and insured columns (A) from P.FKAssure, both
        ' read from the same Clients table. Full names drop NULL parts, so a NULL Prenom with Nom
        ' "Roy" gives "Roy" without a leading space. Province loses its parentheses and "é", so
        ' "Québec (QC)" becomes "Quebec QC". In MySQL, CONCAT returns NULL if Rue or App is NULL,
        ' which GetValue then turns into "". The e-mail joins are LEFT JOINs on the Main flag, so
        ' a person without one still yields a row with a NULL address.
        Requete = "SELECT FN.`ConsoleWeb`, F.`FkFicheClient`," & vbCrLf &
            "A.`Prenom` AS PrenomAssu, A.`Nom` AS NomAssu, " & vbCrLf &
            "TRIM(CONCAT(TRIM(IFNULL(A.Prenom,'')),' ',TRIM(IFNULL(A.Nom,'')))) AS NomAssuComplet," & vbCrLf &
            "TRIM(CONCAT(A.`Rue`, ' ', A.`App`)) AS RueAssu," & vbCrLf &
            "A.`Ville` AS VilleAssu," & vbCrLf &
            "REPLACE(REPLACE(REPLACE(A.`Province`,'(',''),')',''),'é','e') AS ProvinceAssu," & vbCrLf &
            "A.`CodePostal` AS CodePostalAssu," & vbCrLf &
            "A.`Telephone` AS TelAssu," & vbCrLf &
            "A.`TelCell` AS TelCellAssu," & vbCrLf &
            "EC.`eMail` AS MailClient," & vbCrLf &
            "C.Prenom AS PrenomClient, C.Nom AS NomClient," & vbCrLf &
            "TRIM(CONCAT(TRIM(IFNULL(C.Prenom,'')),' ',TRIM(IFNULL(C.Nom,'')))) AS NomClientComplet," & vbCrLf &
            "EA.`eMail` AS MailAssu," & vbCrLf &
            "TRIM(CONCAT(C.`Rue`, ' ', C.`App`)) AS RueClient," & vbCrLf &
            "C.`Ville` AS VilleClient," & vbCrLf &
            "REPLACE(REPLACE(REPLACE(C.`Province`,'(',''),')',''),'é','e') AS ProvinceClient," & vbCrLf &
            "C.`CodePostal` AS CodePostalClient," & vbCrLf &
            "C.`Telephone` AS TelClient," & vbCrLf &
            "C.`TelCell` AS TelCellClient," & vbCrLf &
            "SUM(F.`Montant` + F.MontantNonComish) AS PrimeTotal," & vbCrLf &
            "SUM(F.`TaxeMontan`) AS TaxeTotal," & vbCrLf &
            "SUM(F.`HonTotal`) AS HonTotal," & vbCrLf &
            "SUM(F.`FDMontant`) AS FDTotal," & vbCrLf &
            "ROUND(SUM(F.`HonTotal`) + SUM(F.`FDMontant`),2) AS FraisTotal" & vbCrLf &
            "FROM VelsariaBU.Factures AS F" & vbCrLf &
            "JOIN VelsariaBU.Polices AS P" & vbCrLf &
            "  ON P.`FKFicheClient` = F.`FkFicheClient`" & vbCrLf &
            "  AND P.`PoliceNum` = F.`PKPolice`" & vbCrLf &
            "JOIN VelsariaBU.Financiers AS FN" & vbCrLf &
            "  ON FN.PKFinancier = P.`FKFinancier`" & vbCrLf &
            "JOIN VelsariaBU.Clients AS C" & vbCrLf &
            "  ON C.`PKClient` = P.`FKClient`" & vbCrLf &
            "LEFT JOIN VelsariaBU.eMail AS EC" & vbCrLf &
            "  ON EC.`FKClient` = C.`PKClient`" & vbCrLf &
            "  AND EC.`Main`" & vbCrLf &
            "JOIN VelsariaBU.Clients AS A" & vbCrLf &
            "  ON A.`PKClient` = P.`FKAssure`" & vbCrLf &
            "LEFT JOIN VelsariaBU.eMail AS EA" & vbCrLf &
            "  ON EA.`FKClient` = A.`PKClient`" & vbCrLf &
            "  AND EA.`Main`" & vbCrLf &
            "WHERE F.`NoFacture` = {0}" & vbCrLf &
            "  AND F.`FkFicheClient` = {1};"
        ' Both arguments go through SqlTexte, so each {0} and {1} placeholder receives a complete
        ' quoted literal rather than raw text.
        Requete = String.Format(Requete, SqlTexte(NoFacture), SqlTexte(MaFC))
        dt = mEvroren.G_DBConnection.GetDataTable(Requete, False)
        ' Only the first row is kept; InError stays True, and RowInfo stays Nothing, when the
        ' table is empty.
        If dt.Rows.Count > 0 Then
            RowInfo = dt.Rows(0)
            InError = False
        End If
    End Sub
    ''' <summary>
    ''' Builds a single-quoted SQL literal: backslashes are doubled first, then single quotes.
    ''' "O'Neil" gives 'O''Neil' and a Nothing value gives ''. Doing backslashes first keeps the
    ''' quotes added by the second step from being altered.
    ''' </summary>
    Private Shared Function SqlTexte(ByVal Valeur As String) As String
        Return "'" & If(Valeur, "").Replace("\", "\\").Replace("'", "''") & "'"
    End Function
    ''' <summary>
    ''' Returns False whenever the constructor loaded no row; otherwise the result rests on the
    ''' ConsoleWeb column, which BuildStatic places at the front of every URL.
    ''' </summary>
    Public Function IsValid() As Boolean
        Dim ItsOK As Boolean = False
        If Not InError Then
            If Not RowInfo("ConsoleWeb").ToString.IsNullOrEmpty Then ItsOK = True
        End If
        Return ItsOK
    End Function
    ''' <summary>
    ''' Every getter below follows this pattern: it preloads "No Rows" and calls GetValue with its
    ''' column name only when a row was loaded. With ForSending set, the value is percent-encoded
    ''' for a query string.
    ''' </summary>
    Public Function GetNomClient(Optional ForSending As Boolean = False) As String
        Dim TROUVE As String
        Dim Champ As String
        TROUVE = "No Rows"
        Champ = "NomClient"
        If Not InError Then
            TROUVE = GetValue(Champ, ForSending)
        End If
        Return TROUVE
    End Function
    Public Function GetPrenomClient(Optional ForSending As Boolean = False) As String
        Dim TROUVE As String
        Dim Champ As String
        TROUVE = "No Rows"
        Champ = "PrenomClient"
        If Not InError Then
            TROUVE = GetValue(Champ, ForSending)
        End If
        Return TROUVE
    End Function
    Public Function GetNomCompletClient(Optional ForSending As Boolean = False) As String
        Dim TROUVE As String
        Dim Champ As String
        TROUVE = "No Rows"
        Champ = "NomClientComplet"
        If Not InError Then
            TROUVE = GetValue(Champ, ForSending)
        End If
        Return TROUVE
    End Function
    Public Function GetRueClient(Optional ForSending As Boolean = False) As String
        Dim TROUVE As String
        Dim Champ As String
        TROUVE = "No Rows"
        Champ = "RueClient"
        If Not InError Then
            TROUVE = GetValue(Champ, ForSending)
        End If
        Return TROUVE
    End Function
    Public Function GetVilleClient(Optional ForSending As Boolean = False) As String
        Dim TROUVE As String
        Dim Champ As String
        TROUVE = "No Rows"
        Champ = "VilleClient"
        If Not InError Then
            TROUVE = GetValue(Champ, ForSending)
        End If
        Return TROUVE
    End Function
    Public Function GetProvinceClient(Optional ForSending As Boolean = False) As String
        Dim TROUVE As String
        Dim Champ As String
        TROUVE = "No Rows"
        Champ = "ProvinceClient"
        If Not InError Then
            TROUVE = GetValue(Champ, ForSending)
        End If
        Return TROUVE
    End Function
    Public Function GetCodePostalClient(Optional ForSending As Boolean = False) As String
        Dim TROUVE As String
        Dim Champ As String
        TROUVE = "No Rows"
        Champ = "CodePostalClient"
        If Not InError Then
            TROUVE = GetValue(Champ, ForSending)
        End If
        Return TROUVE
    End Function
    Public Function GetTelephoneClient(Optional ForSending As Boolean = False) As String
        Dim TROUVE As String
        Dim Champ As String
        TROUVE = "No Rows"
        Champ = "TelClient"
        If Not InError Then
            TROUVE = GetValue(Champ, ForSending)
        End If
        Return TROUVE
    End Function
    Public Function GetCellClient(Optional ForSending As Boolean = False) As String
        Dim TROUVE As String
        Dim Champ As String
        TROUVE = "No Rows"
        Champ = "TelCellClient"
        If Not InError Then
            TROUVE = GetValue(Champ, ForSending)
        End If
        Return TROUVE
    End Function
    Public Function GetCourielClient(Optional ForSending As Boolean = False) As String
        Dim TROUVE As String
        Dim Champ As String
        TROUVE = "No Rows"
        Champ = "MailClient"
        If Not InError Then
            TROUVE = GetValue(Champ, ForSending)
        End If
        Return TROUVE
    End Function
    ''' <summary>
    ''' The Assureur getters read the A-prefixed columns, which the query takes from the Clients row
    ''' joined through P.FKAssure.
    ''' </summary>
    Public Function GetNomAssureur(Optional ForSending As Boolean = False) As String
        Dim TROUVE As String
        Dim Champ As String
        TROUVE = "No Rows"
        Champ = "NomAssu"
        If Not InError Then
            TROUVE = GetValue(Champ, ForSending)
        End If
        Return TROUVE
    End Function
    Public Function GetPrenomAssureur(Optional ForSending As Boolean = False) As String
        Dim TROUVE As String
        Dim Champ As String
        TROUVE = "No Rows"
        Champ = "PrenomAssu"
        If Not InError Then
            TROUVE = GetValue(Champ, ForSending)
        End If
        Return TROUVE
    End Function
    Public Function GetNomCompletAssureur(Optional ForSending As Boolean = False) As String
        Dim TROUVE As String
        Dim Champ As String
        TROUVE = "No Rows"
        Champ = "NomAssuComplet"
        If Not InError Then
            TROUVE = GetValue(Champ, ForSending)
        End If
        Return TROUVE
    End Function
    Public Function GetRueAssureur(Optional ForSending As Boolean = False) As String
        Dim TROUVE As String
        Dim Champ As String
        TROUVE = "No Rows"
        Champ = "RueAssu"
        If Not InError Then
            TROUVE = GetValue(Champ, ForSending)
        End If
        Return TROUVE
    End Function
    Public Function GetVilleAssureur(Optional ForSending As Boolean = False) As String
        Dim TROUVE As String
        Dim Champ As String
        TROUVE = "No Rows"
        Champ = "VilleAssu"
        If Not InError Then
            TROUVE = GetValue(Champ, ForSending)
        End If
        Return TROUVE
    End Function
    Public Function GetProvinceAssureur(Optional ForSending As Boolean = False) As String
        Dim TROUVE As String
        Dim Champ As String
        TROUVE = "No Rows"
        Champ = "ProvinceAssu"
        If Not InError Then
            TROUVE = GetValue(Champ, ForSending)
        End If
        Return TROUVE
    End Function
    Public Function GetCodePostalAssureur(Optional ForSending As Boolean = False) As String
        Dim TROUVE As String
        Dim Champ As String
        TROUVE = "No Rows"
        Champ = "CodePostalAssu"
        If Not InError Then
            TROUVE = GetValue(Champ, ForSending)
        End If
        Return TROUVE
    End Function
    Public Function GetTelephoneAssureur(Optional ForSending As Boolean = False) As String
        Dim TROUVE As String
        Dim Champ As String
        TROUVE = "No Rows"
        Champ = "TelAssu"
        If Not InError Then
            TROUVE = GetValue(Champ, ForSending)
        End If
        Return TROUVE
    End Function
    Public Function GetCellAssureur(Optional ForSending As Boolean = False) As String
        Dim TROUVE As String
        Dim Champ As String
        TROUVE = "No Rows"
        Champ = "TelCellAssu"
        If Not InError Then
            TROUVE = GetValue(Champ, ForSending)
        End If
        Return TROUVE
    End Function
    Public Function GetCourielAssureur(Optional ForSending As Boolean = False) As String
        Dim TROUVE As String
        Dim Champ As String
        TROUVE = "No Rows"
        Champ = "MailAssu"
        If Not InError Then
            TROUVE = GetValue(Champ, ForSending)
        End If
        Return TROUVE
    End Function
    ''' <summary>
    ''' The private getters feed only the URL builders, which always pass True, so their values
    ''' always leave percent-encoded.
    ''' </summary>
    Private Function GetFicheClient(Optional ForSending As Boolean = False) As String
        Dim TROUVE As String
        Dim Champ As String
        TROUVE = "No Rows"
        Champ = "FKFicheClient"
        If Not InError Then
            TROUVE = GetValue(Champ, ForSending)
        End If
        Return TROUVE
    End Function
    ''' <summary>
    ''' The amount getters read SUM columns, so their values are numbers that GetValue writes with
    ''' "." as the decimal separator whatever the machine's culture.
    ''' </summary>
    Private Function GetMontantPrime(Optional ForSending As Boolean = False) As String
        Dim TROUVE As String
        Dim Champ As String
        TROUVE = "No Rows"
        Champ = "PrimeTotal"
        If Not InError Then
            TROUVE = GetValue(Champ, ForSending)
        End If
        Return TROUVE
    End Function
    Private Function GetMontantTaxe(Optional ForSending As Boolean = False) As String
        Dim TROUVE As String
        Dim Champ As String
        TROUVE = "No Rows"
        Champ = "TaxeTotal"
        If Not InError Then
            TROUVE = GetValue(Champ, ForSending)
        End If
        Return TROUVE
    End Function
    ''' <summary>
    ''' FraisTotal is rounded in SQL after the two sums are added, so HonTotal 10 and FDTotal 2.5
    ''' give 12.5 before formatting.
    ''' </summary>
    Private Function GetMontantFraisTotal(Optional ForSending As Boolean = False) As String
        Dim TROUVE As String
        Dim Champ As String
        TROUVE = "No Rows"
        Champ = "FraisTotal"
        If Not InError Then
            TROUVE = GetValue(Champ, ForSending)
        End If
        Return TROUVE
    End Function
    Private Function GetFDMontant(Optional ForSending As Boolean = False) As String
        Dim TROUVE As String
        Dim Champ As String
        TROUVE = "No Rows"
        Champ = "FDTotal"
        If Not InError Then
            TROUVE = GetValue(Champ, ForSending)
        End If
        Return TROUVE
    End Function
    Private Function GetHonMontant(Optional ForSending As Boolean = False) As String
        Dim TROUVE As String
        Dim Champ As String
        TROUVE = "No Rows"
        Champ = "HonTotal"
        If Not InError Then
            TROUVE = GetValue(Champ, ForSending)
        End If
        Return TROUVE
    End Function
    ''' <summary>
    ''' A NULL column becomes "" through DBNull, and numbers are written with the invariant
    ''' culture. When SafeValue is set, "#" becomes "Numéro" and the whole value is then
    ''' percent-encoded, so a value cannot cut the query string or start a fragment. Example:
    ''' "12 &amp; 14 #3" becomes "12%20%26%2014%20Num%C3%A9ro3". Spaces, "=", "+", "%" and accents
    ''' are encoded as well.
    ''' </summary>
    Private Function GetValue(ByVal myColumn As String, ByVal SafeValue As Boolean) As String
        Dim value As String = Convert.ToString(RowInfo.Item(myColumn), System.Globalization.CultureInfo.InvariantCulture)
        If SafeValue Then
            value = Uri.EscapeDataString(value.Replace("#", "Numéro"))
        End If
        Return value
    End Function
    ''' <summary>
    ''' Identifies the logical fields that the URL dictionaries map their keys to; the Select Case
    ''' blocks pick a getter for each member.
    ''' </summary>
    Private Enum ChampList
        FicheClient
        NomComplet
        Nom
        Prenom
        Mail
        Rue
        Ville
        Province
        CodePostal
        TelCell
        Telephone
        PrimeTotal
        FraisTotal
        TaxeTotal
        FDMontant
        HonMontant
    End Enum

    ''' <summary>
    ''' Needs a loaded row, because BuildStatic reads RowInfo directly; when the constructor found
    ''' none, RowInfo is Nothing. Output has the form ConsoleWeb followed by
    ''' "ClientID=0&amp;bid=XXXX&amp;pt=COMMERCIAL&amp;cid=…&amp;…&amp;ti=…&amp;tiTax=…&amp;pf=…",
    ''' in dictionary enumeration order.
    ''' </summary>
    Public Function GetFormatedURLClient() As String
        Dim parameters As List(Of String)
        parameters = New List(Of String)
        BuildStatic(parameters)
        ' The parameter order follows DictionUrlBuild's enumeration; a key whose ChampList has no
        ' Case here is skipped without any output.
        For Each KVP As KeyValuePair(Of String, ChampList) In DictionUrlBuild
            Select Case KVP.Value
                Case ChampList.FicheClient
                    parameters.Add(KVP.Key & "=" & Me.GetFicheClient(True))
                Case ChampList.Mail
                    parameters.Add(KVP.Key & "=" & Me.GetCourielClient(True))
                Case ChampList.Nom
                    parameters.Add(KVP.Key & "=" & Me.GetNomClient(True))
                Case ChampList.Prenom
                    parameters.Add(KVP.Key & "=" & Me.GetPrenomClient(True))
                Case ChampList.NomComplet
                    parameters.Add(KVP.Key & "=" & Me.GetNomCompletClient(True))
                Case ChampList.Rue
                    parameters.Add(KVP.Key & "=" & Me.GetRueClient(True))
                Case ChampList.Ville
                    parameters.Add(KVP.Key & "=" & Me.GetVilleClient(True))
                Case ChampList.Province
                    parameters.Add(KVP.Key & "=" & Me.GetProvinceClient(True))
                Case ChampList.CodePostal
                    parameters.Add(KVP.Key & "=" & Me.GetCodePostalClient(True))
                Case ChampList.Telephone
                    parameters.Add(KVP.Key & "=" & Me.GetTelephoneClient(True))
                Case ChampList.TelCell
                    parameters.Add(KVP.Key & "=" & Me.GetCellClient(True))
            End Select
        Next
        ' The amounts are appended last so they follow the contact fields; BuildMontant adds to
        ' the same list.
        BuildMontant(parameters)
        Return Join(parameters.ToArray, "&")
    End Function
    ''' <summary>
    ''' Same keys and order as the client URL, but the contact fields come from the insured columns;
    ''' cid still comes from the invoice's FkFicheClient.
    ''' </summary>
    Public Function GetFormatedURLAssureur() As String
        Dim parameters As List(Of String)
        parameters = New List(Of String)
        BuildStatic(parameters)
        For Each KVP As KeyValuePair(Of String, ChampList) In DictionUrlBuild
            Select Case KVP.Value
                Case ChampList.FicheClient
                    parameters.Add(KVP.Key & "=" & Me.GetFicheClient(True))
                Case ChampList.Mail
                    parameters.Add(KVP.Key & "=" & Me.GetCourielAssureur(True))
                Case ChampList.Nom
                    parameters.Add(KVP.Key & "=" & Me.GetNomAssureur(True))
                Case ChampList.Prenom
                    parameters.Add(KVP.Key & "=" & Me.GetPrenomAssureur(True))
                Case ChampList.NomComplet
                    parameters.Add(KVP.Key & "=" & Me.GetNomCompletAssureur(True))
                Case ChampList.Rue
                    parameters.Add(KVP.Key & "=" & Me.GetRueAssureur(True))
                Case ChampList.Ville
                    parameters.Add(KVP.Key & "=" & Me.GetVilleAssureur(True))
                Case ChampList.Province
                    parameters.Add(KVP.Key & "=" & Me.GetProvinceAssureur(True))
                Case ChampList.CodePostal
                    parameters.Add(KVP.Key & "=" & Me.GetCodePostalAssureur(True))
                Case ChampList.Telephone
                    parameters.Add(KVP.Key & "=" & Me.GetTelephoneAssureur(True))
                Case ChampList.TelCell
                    parameters.Add(KVP.Key & "=" & Me.GetCellAssureur(True))
            End Select
        Next
        BuildMontant(parameters)
        Return Join(parameters.ToArray, "&")
    End Function
    ''' <summary>
    ''' Mixes both sources: every contact field comes from the insured columns except "cn", which
    ''' uses the client's full name.
    ''' </summary>
    Public Function GetFormatedURLBusiness() As String
        Dim parameters As List(Of String)
        parameters = New List(Of String)
        BuildStatic(parameters)
        For Each KVP As KeyValuePair(Of String, ChampList) In DictionUrlBuild
            Select Case KVP.Value
                Case ChampList.FicheClient
                    parameters.Add(KVP.Key & "=" & Me.GetFicheClient(True))
                Case ChampList.Mail
                    parameters.Add(KVP.Key & "=" & Me.GetCourielAssureur(True))
                Case ChampList.Nom
                    parameters.Add(KVP.Key & "=" & Me.GetNomAssureur(True))
                Case ChampList.Prenom
                    parameters.Add(KVP.Key & "=" & Me.GetPrenomAssureur(True))
                Case ChampList.NomComplet
                    ' This is the one field of the business URL taken from the client's columns
                    ' rather than the insured's.
                    parameters.Add(KVP.Key & "=" & Me.GetNomCompletClient(True))
                Case ChampList.Rue
                    parameters.Add(KVP.Key & "=" & Me.GetRueAssureur(True))
                Case ChampList.Ville
                    parameters.Add(KVP.Key & "=" & Me.GetVilleAssureur(True))
                Case ChampList.Province
                    parameters.Add(KVP.Key & "=" & Me.GetProvinceAssureur(True))
                Case ChampList.CodePostal
                    parameters.Add(KVP.Key & "=" & Me.GetCodePostalAssureur(True))
                Case ChampList.Telephone
                    parameters.Add(KVP.Key & "=" & Me.GetTelephoneAssureur(True))
                Case ChampList.TelCell
                    parameters.Add(KVP.Key & "=" & Me.GetCellAssureur(True))
            End Select
        Next
        BuildMontant(parameters)
        Return Join(parameters.ToArray, "&")
    End Function
    ''' <summary>
    ''' Must run first on an empty list, because only the entry added while the list is empty gets
    ''' the ConsoleWeb prefix. ConsoleWeb is joined with no separator, so it must itself end with
    ''' whatever precedes the first parameter. These static values are not encoded.
    ''' </summary>
    Private Sub BuildStatic(ByRef MaListe As List(Of String))
        For Each KVP As KeyValuePair(Of String, String) In StaticValueURLBuild
            ' The count test marks the first static pair; if the list already held items, no entry
            ' would carry the ConsoleWeb prefix.
            If MaListe.Count = 0 Then
                MaListe.Add(RowInfo("ConsoleWeb").ToString & KVP.Key & "=" & KVP.Value)
            Else
                MaListe.Add(KVP.Key & "=" & KVP.Value)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Appends one "key=value" per DitioMontantBuild entry, each value encoded through the private
    ''' amount getters. With TaxeTotal 14.95, it adds "tiTax=14.95".
    ''' </summary>
    Private Sub BuildMontant(ByRef MaListe As List(Of String))
        For Each KVP As KeyValuePair(Of String, ChampList) In DitioMontantBuild
            ' The HonMontant and FDMontant cases run only if those members are added to
            ' DitioMontantBuild.
            Select Case KVP.Value
                Case ChampList.HonMontant
                    MaListe.Add(KVP.Key & "=" & GetHonMontant(True))
                Case ChampList.FDMontant
                    MaListe.Add(KVP.Key & "=" & GetFDMontant(True))
                Case ChampList.FraisTotal
                    MaListe.Add(KVP.Key & "=" & GetMontantFraisTotal(True))
                Case ChampList.TaxeTotal
                    MaListe.Add(KVP.Key & "=" & GetMontantTaxe(True))
                Case ChampList.PrimeTotal
                    MaListe.Add(KVP.Key & "=" & GetMontantPrime(True))
            End Select
        Next
    End Sub
End Class
