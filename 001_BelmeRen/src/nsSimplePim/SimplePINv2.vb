' Sends client and invoice data from the local MySQL database to the SimplePIN web API as
' hand-built XML, and stores the payment link it returns. A typical run starts in AddNewInvoice.
' It reads the service configuration for the invoice and makes sure a matching customer exists
' remotely, by searching and then adding or updating. It then posts the invoice with its line
' items, taxes and optional payment plans, and writes the returned URL and uuid back to the
' Operation rows. Each request path is appended directly to the InfoSimplePin URL, and every post
' goes through DemandeXML, which also logs the request and reply to a table. Errors are mostly
' shown to the user in message boxes rather than thrown.
Imports System.Xml
Imports System.IO
Imports System.Net
Imports System.Text
Imports MySql.Data.MySqlClient

Namespace nsSimplePim
Public Module SimplePINv2

  ''' <summary>
  ''' Connection settings for one remote account. MessageWebServiceURL is the base that every
  ''' request path is concatenated onto. Authorization and Token are sent unchanged as HTTP headers
  ''' on each call. ExtractInfoSimplePIN returns a default value, with every field Nothing, when the
  ''' configuration is rejected.
  ''' </summary>
  Public Structure InfoSimplePin
    Public MessageWebServiceURL As String
    Public Authorization As String
    Public Token As String
  End Structure

#Region "Loading config"

  ''' <summary>
  ''' Picks the configuration string for an invoice. With FKFicheClient = -1 the invoice number is
  ''' ignored and the first financier flagged for this integration is used. Otherwise the financier
  ''' is found through the invoice's policy: P.FKFinancier when P.FkMode is 1, P.PaymentMethod
  ''' otherwise. Only a financier flagged for the integration matches.
  ''' </summary>
  Public Function LoadInfoSimplePIN(NoFacture As String, FKFicheClient As Integer) As InfoSimplePin

    Dim inf = String.Empty
    If FKFicheClient = -1 Then
      inf = G_DBConnection.GetDataScalar("SELECT F.`ConfigSimplePIN` FROM `Financiers` AS F 
WHERE F.Integration='SimplePIN' LIMIT 1;").ToString
    Else
      ' The invoice number is escaped before being embedded in the SQL. FKFicheClient is an
      ' Integer, so its concatenation cannot carry quotes.
      inf = G_DBConnection.GetDataScalar("SELECT F.`ConfigSimplePIN` FROM `Financiers` AS F 
JOIN Polices AS P ON IF(P.FkMode=1,P.`FKFinancier`,P.PaymentMethod)=F.`PKFinancier` 
JOIN Factures AS Fa ON Fa.`FkFicheClient`=P.`FKFicheClient` AND Fa.`PKPolice` = P.`PoliceNum` 
WHERE F.Integration='SimplePIN' AND Fa.`NoFacture`='" & MySqlHelper.EscapeString(If(NoFacture, "")) & "' AND Fa.FKFicheClient = " & FKFicheClient & ";").ToString
    End If

    Return ExtractInfoSimplePIN(inf.ToString)
  End Function
  ''' <summary>
  ''' Loads one financier's configuration directly by its key. The financier must also be flagged
  ''' for this integration, or no configuration string is found.
  ''' </summary>
  Public Function LoadInfoSimplePIN(FKFicancier As Integer) As InfoSimplePin
    Dim inf = G_DBConnection.GetDataScalar("SELECT F.`ConfigSimplePIN` FROM `Financiers` AS F 
WHERE F.Integration='SimplePIN' AND F.PKFinancier= " & FKFicancier & " LIMIT 1;").ToString
    Return ExtractInfoSimplePIN(inf.ToString)
  End Function
  ''' <summary>
  ''' Parses text of the form "url;authorization;token", and any parts after the third are ignored.
  ''' With fewer than three parts the URL stays Nothing, which then fails the version check below.
  ''' An empty input returns a default structure without any message.
  ''' </summary>
  Private Function ExtractInfoSimplePIN(inf As String) As InfoSimplePin
    Dim InfoSimplePin As New InfoSimplePin

    If inf.ToString.Length > 0 Then
      Dim lstInfo = Split(inf, ";")
      If lstInfo.Length >= 3 Then
        InfoSimplePin.MessageWebServiceURL = lstInfo(0)
        InfoSimplePin.Authorization = lstInfo(1)
        InfoSimplePin.Token = lstInfo(2)
      End If
      ' The URL must contain "V2" in any letter case. Otherwise the user is warned and the whole
      ' structure is reset to its default, so all three fields become Nothing.
      If If(InfoSimplePin.MessageWebServiceURL, "").ToUpper.Contains("V2") = False Then
        MsgBox("Config pas sur API v2!!")
        InfoSimplePin = Nothing
      End If
      ' Appends a trailing "/" so that relative paths such as "customer/list" can be concatenated
      ' directly. A URL of four characters or fewer is left untouched.
      If InfoSimplePin.MessageWebServiceURL IsNot Nothing AndAlso InfoSimplePin.MessageWebServiceURL.Length > 4 Then
        If InfoSimplePin.MessageWebServiceURL.EndsWith("/") = False Then
          InfoSimplePin.MessageWebServiceURL = InfoSimplePin.MessageWebServiceURL & "/"
        End If
      End If
    End If
    Return InfoSimplePin
  End Function
#End Region

#Region "list generiques de self"

  ''' <summary>
  ''' Both lookups are GET requests whose query values are appended as given, without URL encoding.
  ''' </summary>
  Public Function getCountries(Lang As String, InfSimplePin As InfoSimplePin) As XmlDocument
    Return getWebRequest("location/countries?locale=" & Lang, InfSimplePin)
  End Function
  Public Function getProvinces(countryId As String, Lang As String, InfSimplePin As InfoSimplePin) As XmlDocument
    Return getWebRequest("location/provinces?locale=" & Lang & "&countryId=" & countryId, InfSimplePin)
  End Function
#End Region

#Region "Client"

  ''' <summary>
  ''' Returns True when the customer exists remotely or was just created. The search uses the suffix
  ''' "-A" plus PKClient, and only rows whose customer_id ends with that suffix count. For PKClient
  ''' 12, "C5-A12" matches but "C5-A112" does not, because the dash must come right before the
  ''' digits. The flag ClientAnonyme holds this result.
  ''' </summary>
  Public Function AddOrUpdateCustommer(PKClient As Integer, InfSimplePin As InfoSimplePin, Optional AddOnly As Boolean = False) As Boolean
    Dim ClientAnonyme As Boolean = False

    Dim custommers = getCustomers(InfSimplePin, "-A" & PKClient.ToString)
    Dim typedXml = New DataSet
    ' The XML reply is loaded into a DataSet so that each customer_model element becomes a row.
    ' When the reply has no such element the table is absent, and the customer is treated as
    ' missing.
    typedXml.ReadXml(New XmlTextReader(New StringReader(custommers.OuterXml)))
    If typedXml.Tables.Contains("customer_model") Then
      For Each CustommerRow As DataRow In typedXml.Tables("customer_model").Rows
        If CustommerRow("customer_id").ToString.EndsWith("-A" & PKClient.ToString) Then
          ClientAnonyme = True
        End If
      Next
    End If

    ' With AddOnly set, an existing customer is accepted without asking whether to refresh its
    ' data.
    If AddOnly And ClientAnonyme Then
      '' si le client existe c'est good!
      Return ClientAnonyme
    End If

    ' The update is optional and its reply is not checked, so an existing customer returns True
    ' whatever the user answers. A new customer counts as created unless the reply text contains
    ' "ERROR" in any letter case. That includes the "ERROR" string addCustomer returns when the
    ' client row is missing.
    If ClientAnonyme Then
      Dim updateClient = MsgBox("Faire la mise à jour de l'info client de VELVOVO+ chez SimplePIN?", vbYesNo, "SimplePIN")
      If updateClient = vbYes Then
        updateCustomer(PKClient, InfSimplePin)
      End If
    Else
      '' Ajout du client
      If addCustomer(PKClient, InfSimplePin, True).ToUpper.Contains("ERROR") = False Then
        ClientAnonyme = True
      End If
    End If

    Return ClientAnonyme
  End Function

#Region "XML"

  ''' <summary>
  ''' Posts a customer search whose reply lists customer_model elements sorted by customer ID.
  ''' SearchFilter is inserted into the search element without escaping.
  ''' </summary>
  Public Function getCustomers(InfSimplePin As InfoSimplePin, Optional SearchFilter As String = "") As XmlDocument
    Dim dateFrom As Date = DateSerial(1900, 1, 1)
    Dim dateTo As Date = DateSerial(3000, 1, 1)

    Dim demande As String

    demande = "<?xml version=""1.0"" encoding=""UTF-8""?> 
<customer_list_filter_api_v2model> 
	<search>" & SearchFilter & "</search> 
	<sort>CUSTOMER_ID</sort> 
</customer_list_filter_api_v2model>"

    Return DemandeXML(demande, "customer/list", InfSimplePin)
  End Function

  ''' <summary>
  ''' Builds the add or update request from the client row and its main active phone number. The
  ''' customer ID is "C" + FKFicheClient + "-A" + PKClient. AddOrUpdateCustommer searches for that
  ''' same form and addInvoiceToClient refers to it, so all three must stay in step. addClient
  ''' chooses between customer/add and customer/update, and the update passes that ID as a query
  ''' value.
  ''' </summary>
  Public Function addCustomer(PKClient As Integer, InfSimplePin As InfoSimplePin, addClient As Boolean) As String
    Dim infoClient As DataTable = G_DBConnection.GetDataTable("SELECT C.FKFicheClient, 
	C.Rue, 
	C.`App`, 
	C.`Ville`, 
	`GetEmailsFormated`(C.`Courriel`) AS eMail, 
	C.`DateDepuisLe`, 
	TRIM(CONCAT(ifnull(C.`Prenom`,''),' ',ifnull(C.`Nom`,''))) AS NomClient, 
	C.`PKClient`, 
	C.`Province`, 
	C.`Pays`, 
	C.`CodePostal`, 
	-- if(trim(C.`TelCell`)<>'',C.`TelCell`,if(trim(C.`Telephone`)<>'',C.`Telephone`,if(trim(C.`TelTrav`)<>'',C.`TelTrav`,''))) as Telephone 
   ifnull(PN.Number,'') AS Telephone 
FROM Clients AS C 
LEFT JOIN PhoneNumber AS PN
  ON PN.Actif
  AND PN.Main
  AND C.PKClient = PN.FKClient
WHERE C.PKClient = " & PKClient & ";", False)

    Dim Retour As XmlDocument = Nothing
    If infoClient.Rows.Count > 0 Then
      Dim ClientPrincipail As DataRow = infoClient.Rows(0)

      ' A missing or unreadable DateDepuisLe makes DateSimplePin return an empty string, and the
      ' current time is sent instead.
      Dim Created As String = DateSimplePin(EvrorenCDate(ClientPrincipail("DateDepuisLe").ToString))
      If Created = "" Then
        Created = DateSimplePin(Now)
      End If

      ' Province and country are mapped to fixed codes. Unknown values show a message but still
      ' produce the default codes.
      Dim Province = ProvinceSimplePin(ClientPrincipail("Province").ToString)

      ' Only the client with PKClient 0 gets a fallback e-mail. It is built from the phone digits,
      ' with spaces and dashes removed, plus a fixed domain. If the phone is not in the expected
      ' format, the digit part is empty.
      Dim eMail = ValiderText(ClientPrincipail("eMail").ToString)
      If eMail.Trim = "" And PKClient = 0 Then
        eMail = PhoneSimplePin(ClientPrincipail("Telephone").ToString).Replace(" ", "").Replace("-", "") & "@simplepin.com"
      End If

      Dim Demande As String
      Dim urlAdd As String
      If addClient Then
        urlAdd = "customer/add"
      Else
        urlAdd = "customer/update?customer_id=" & "C" & ClientPrincipail("FKFicheClient").ToString & "-A" & ClientPrincipail("PKClient").ToString
      End If
      ' Text fields go through ValiderText to escape &, < and >, and the name is cut to 150
      ' characters after escaping. The postal code and the phone number are inserted without
      ' escaping.
      Demande = "<add_update_cc_profile_model> 
	<customer_name>" & Left(ValiderText(ClientPrincipail("NomClient").ToString), 150) & "</customer_name> 
	<customer_id>C" & ClientPrincipail("FKFicheClient").ToString & "-A" & ClientPrincipail("PKClient").ToString & "</customer_id> 
	<main_address> 
	   <address>" & ValiderText(ClientPrincipail("Rue").ToString & " " & ClientPrincipail("App").ToString).Trim & "</address> 
	   <city>" & ValiderText(ClientPrincipail("Ville").ToString) & "</city> 
	   <zip>" & ClientPrincipail("CodePostal").ToString.Trim & "</zip> 
	   <country>" & PaysSimplePin(ClientPrincipail("Pays").ToString) & "</country> 
	   <province>" & Province & "</province> 
	</main_address> 
	<phone_number>" & PhoneSimplePin(ClientPrincipail("Telephone").ToString) & "</phone_number> 
	<customer_since>" & Created & "</customer_since> 
	<contract_email>" & eMail & "</contract_email> 
</add_update_cc_profile_model>"


      Retour = DemandeXML(Demande, urlAdd, InfSimplePin)
    End If
    ' No client row: nothing was sent, reported as an error to AddOrUpdateCustommer.
    If Retour Is Nothing Then Return "ERROR"
    ' AddOrUpdateCustommer only searches this text for "ERROR", so any other reply counts as
    ' success.
    Return Retour.InnerXml
  End Function

  ''' <summary>
  ''' Sends the same request as addCustomer, but to customer/update for the existing customer ID.
  ''' </summary>
  Public Function updateCustomer(PKClient As Integer, InfSimplePin As InfoSimplePin) As String
    Return addCustomer(PKClient, InfSimplePin, False)
  End Function

#End Region
#End Region

#Region "Facture"

  ''' <summary>
  ''' Loads the configuration from the invoice, ensures the customer exists, posts the invoice and
  ''' returns the url element of the reply. An empty result means no customer, no url in the reply,
  ''' or an exception, which is shown to the user rather than thrown. A reply with a uuid but no url
  ''' still gets a link stored by addInvoiceToClient, yet this method returns empty.
  ''' </summary>
  Public Function AddNewInvoice(PKClient As Integer, FKFicheClient As Integer, NoFacture As String, sendNow As Boolean) As String
    Dim InvoiceUrl As String = String.Empty
    Try
      Dim InfSimplePin As InfoSimplePin = LoadInfoSimplePIN(NoFacture, FKFicheClient)
      If AddOrUpdateCustommer(PKClient, InfSimplePin) Then
        Dim InvoiceDoc = addInvoiceToClient(PKClient, NoFacture, FKFicheClient, sendNow, InfSimplePin)
        If InvoiceDoc IsNot Nothing AndAlso InvoiceDoc.GetElementsByTagName("url").Count > 0 Then
          InvoiceUrl = InvoiceDoc.GetElementsByTagName("url").Item(0).InnerText
        End If
      End If
    Catch ex As Exception
      Dim Msg As String = ex.Message.ToString
      If ex.InnerException IsNot Nothing Then
        Msg = Msg & " : " & ex.InnerException.ToString
      End If
      MsgBox(Msg)
    End Try

    Return InvoiceUrl
  End Function

  ''' <summary>
  ''' Interactive wrapper around the invoice call. It asks whether the service should e-mail the
  ''' invoice, then reports failure or shows the link, and can open a payment form. Lang "FR" gives
  ''' French prompts, and any other value gives English.
  ''' </summary>
  Public Function AddNewInvoice(PKClient As Integer, FKFicheClient As Integer, NoFacture As String, Lang As String) As String
    Dim InvoiceUrl As String = String.Empty

    Dim sendNow = MsgBox(IIf(Lang = "FR", "SimplePIN doit l'envoyer au client?", "SimplePin send an email to the client?"), MsgBoxStyle.YesNo)

    InvoiceUrl = AddNewInvoice(PKClient, FKFicheClient, NoFacture, sendNow = vbYes)

    If InvoiceUrl = String.Empty Then
      If Lang = "FR" Then
        MsgBox("Erreur de transfert à SimplePIN", vbOKOnly, "SimplePIN")
      Else
        MsgBox("Error transmiting to SimplePIN", vbOKOnly, "SimplePIN")
      End If
    Else
      ' The link is shown in an input box so it can be copied; the box's return value is ignored.
      InputBox(IIf(Lang = "FR", "Envoyé", "Sent").ToString, "SimplePIN", InvoiceUrl.Trim)
      Dim envoyerPaiement = MsgBox("Entrer le paiement pour le clients?", MsgBoxStyle.YesNo)
      If envoyerPaiement = vbYes Then
        ' The uuid is everything after the first "=" in the link, so "...?invoiceId=abc" gives
        ' "abc". With no "=", IndexOf returns -1 and the whole link is used.
        Dim uuID = InvoiceUrl.Trim.Substring(InvoiceUrl.Trim.IndexOf("=") + 1)
        ' The configuration is loaded again from the invoice rather than reused from the invoice
        ' call.
        Dim formPaimentUrl = GetPopupPaiment(uuID, Lang, LoadInfoSimplePIN(NoFacture, FKFicheClient))

        If formPaimentUrl.Trim <> String.Empty Then
          ' Tries a browser executable at four fixed paths in order. If none exists, the URL is
          ' handed to the shell's default handler.
          If System.IO.File.Exists("c:\Program Files\Mozilla Firefox\firefox.exe") Then
            Process.Start("c:\Program Files\Mozilla Firefox\firefox.exe", formPaimentUrl)
          ElseIf System.IO.File.Exists("D:\FirefoxPortable\App\Firefox64\firefox.exe") Then
            Process.Start("D:\FirefoxPortable\App\Firefox64\firefox.exe", formPaimentUrl)
          ElseIf System.IO.File.Exists("c:\FirefoxPortable\App\Firefox64\firefox.exe") Then
            Process.Start("c:\FirefoxPortable\App\Firefox64\firefox.exe", formPaimentUrl)
          ElseIf System.IO.File.Exists("E:\Program Files\Mozilla Firefox\firefox.exe") Then
            Process.Start("E:\Program Files\Mozilla Firefox\firefox.exe", formPaimentUrl)
          Else
            Process.Start(formPaimentUrl)
          End If
        End If

      End If
    End If

    Return InvoiceUrl
  End Function

  ''' <summary>
  ''' Builds and posts the invoice, then records the payment link. The configuration is loaded from
  ''' the invoice only when none is passed. Client and invoice data are read separately, and the
  ''' invoice is grouped by invoice number so its sums cover every row of that invoice. Returns the
  ''' service's reply, or Nothing when either query returns no rows.
  ''' </summary>
  Public Function addInvoiceToClient(PKClient As Integer, NoFacture As String, FKFicheClient As Integer, sendNow As Boolean, Optional InfSimplePIN As InfoSimplePin = Nothing) As XmlDocument
    If IsNothing(InfSimplePIN) Then InfSimplePIN = LoadInfoSimplePIN(NoFacture, FKFicheClient)
    ' Column list for SP_V_FactureInfo. Amounts come back as FORMAT text with thousands
    ' separators, which DecimalSimplePin later strips. Text columns come in _FR and _EN pairs, and
    ' the suffix is picked at run time by appending Lang to the base name.
    Dim champsFact = "  `Factures`.`PKFacture`              AS `FA_PKFacture`, 
  `Factures`.`NoFacture`              AS `FA_NoFacture`, 
  `Factures`.`NoPolice`               AS `FA_NoPolice`, 
  `Factures`.`FkFicheClient`          AS `FA_FkFicheClient`, 
  `Factures`.`PKUser`                 AS `FA_PKUser`, 
  `Factures`.`FKProducteur`           AS `FA_FKProducteur`, 
  `Factures`.`PKPolice`               AS `FA_PKPolice`, 
  `Factures`.`FKGenre`                AS `FA_FKGenre`, 
  `Factures`.`CodeImp`                AS `FA_CodeImp`,	 
  `Factures`.`Module`                 AS `FA_Module`, 
  `Factures`.`VersementSelectionne`   AS `FA_VersementSelectionne`, 
  `Factures`.`ListSelectionVersement` AS `FA_ListSelectionVersement`, 
  GROUP_CONCAT(DISTINCT `MD`.`CodeModule` ORDER BY `MD`.`CodeModule` ASC SEPARATOR ' / ') AS `MD_CodeModule`, 
  GROUP_CONCAT(DISTINCT `MD`.`ModuleStart` ORDER BY `MD`.`ModuleStart` ASC SEPARATOR ' / ') AS `MD_ModuleStart`, 
  GROUP_CONCAT(DISTINCT `MD`.`ModuleEnd` ORDER BY `MD`.`ModuleEnd` ASC SEPARATOR ' / ') AS `MD_ModuleEnd`, 
  `Factures`.`TypePol`                AS `FA_TypePol`, 
  `Factures`.`DateEff`                As `FA_DateEff`, 
  `Factures`.`DateEch`                AS `FA_DateEch`, 
  `Factures`.`DateFact`               AS `FA_DateFact`, 
  `Factures`.`Code`                   AS `FA_Code`, 
  `Factures`.`SousCode`               AS `FA_SousCode`, 
  `CO`.`DescFR`                       AS `CO_Desc_FR`, 
  `CO`.`DescEN`                       AS `CO_Desc_EN`, 
  `CO`.`DescMoyenFR`                  AS `CO_DescMoyen_FR`, 
  `CO`.`DescMoyenEN`                  AS `CO_DescMoyen_EN`, 
  `CO`.`NotesFR`                      AS `CO_Notes_FR`, 
  `CO`.`NotesEN`                      AS `CO_Notes_EN`, 
  CAST(CONCAT(SUM(IFNULL(`Factures`.`Acompte`,0)),'') AS CHAR CHARSET utf8) AS `FA_Acompte`, 
  CAST(CONCAT(FORMAT(SUM(`Factures`.`Montant`),2),'') AS CHAR CHARSET utf8) AS `FA_Montant`, 
  IF(IFNULL(RabaisPourcent,0) = 0,'', CONCAT('Crédit: Fonds de stabilisation -',RabaisPourcent,'')) AS `RabaisText_FR`, 
  IF(IFNULL(RabaisPourcent,0) = 0,'', CONCAT('Credit: Stabilization fund -',RabaisPourcent,'')) AS `RabaisText_EN`,   
  CAST(CONCAT(FORMAT(SUM(`Factures`.`TaxeMontan`),2),'') AS CHAR CHARSET utf8) AS `FA_TaxeMontan`, 
  GROUP_CONCAT(DISTINCT CONCAT(`Factures`.`TaxeTaux`,' %') SEPARATOR ' / ') AS `FA_TaxeTaux`, 
  CAST(IF(SUM(`Factures`.`Taxable`)<>SUM(`Factures`.`Montant`), CONCAT(FORMAT(SUM(`Factures`.`Taxable`),2),''),'') AS CHAR CHARSET utf8) AS `FA_Taxable`, 
  IF(Factures.SoldeAnterieur IS NULL, '', CONCAT(Factures.SoldeAnterieur, '')) AS SoldeAnterieur, 
  CAST(CONCAT(FORMAT(SUM(`Factures`.`Total`),2),'') AS CHAR CHARSET utf8) AS `FA_Total`, 
  CAST(CONCAT(FORMAT(SUM(`Factures`.`Total`) + IFNULL(Factures.SoldeAnterieur,0),2),'') AS CHAR CHARSET utf8) AS `FA_TotalAnterieur`,   
  CAST(CONCAT(FORMAT(SUM(`Factures`.`Total` + IFNULL(`Factures`.`Acompte`,0)),2),'') AS CHAR CHARSET utf8) AS `FA_TotalNAcompte`, 
  CAST(CONCAT(FORMAT(SUM(`Factures`.`Total` + IFNULL(`Factures`.`Acompte`,0)) + IFNULL(Factures.SoldeAnterieur,0),2),'') AS CHAR CHARSET utf8) AS `FA_TotalNAcompteAnterieur`, 
  SUM(`Factures`.`Total`) AS `FA_TotalDec`, 
  CAST(CONCAT(FORMAT((`Factures`.`MontantTotal`),2),'') AS CHAR CHARSET utf8) AS `FA_MontantTotal`, 
  CAST(CONCAT(FORMAT((`Factures`.`TaxeTotal`),2),'') AS CHAR CHARSET utf8) AS `FA_TaxeTotal`, 
  CAST(CONCAT(FORMAT((`Factures`.`TaxableTotal`),2),'') AS CHAR CHARSET utf8) AS `FA_TaxableTotal`, 
  CAST(IF(SUM(`Factures`.`HonTotal`)<>0, CONCAT(FORMAT(SUM(`Factures`.`HonTotal`),2),''),'') AS CHAR CHARSET utf8) AS `FA_HonTotal`, 
  CAST(IF(ROUND(SUM(`Factures`.`FDMontant`),2) <>0, CONCAT(FORMAT(ROUND(SUM(`Factures`.`FDMontant`),2),2),''),'') AS CHAR CHARSET utf8) AS `FA_FDMontant`, 
  CAST(CONCAT((`Factures`.`IntM`),' %') AS CHAR CHARSET utf8) AS `FA_IntMP`, 
  CAST(CONCAT((`Factures`.`IntA`),' %') AS CHAR CHARSET utf8) AS `FA_IntAP`, 
  `Factures`.`IntM`                   AS `FA_IntM`, 
  `Factures`.`IntA`                   AS `FA_IntA`, 
  `Factures`.`DatePremierCheque`      AS `FA_DatePremierCheque`, 
  `Factures`.`OptionPaiment`          AS `FA_OptionPaiment`, 
  `Factures`.`OptionHon`              AS `FA_OptionHon`, 
  `Factures`.`OptionAcompte`          AS `FA_OptionAcompte`, 
  `Factures`.`Commentaire`            AS `FA_Commentaire`, 
  `Factures`.`Notes`                  AS `FA_Notes`, 
  `Factures`.`Memo`                   AS `FA_Memo`, 
  `Factures`.`NomCourtier`            AS `FA_NomCourtier`, 
  `Factures`.`RueCourtier`            AS `FA_RueCourtier`, 
  `Factures`.`VilleCourtier`          AS `FA_VilleCourtier`, 
  `Factures`.`MessageEnteteCourtier`  AS `FA_MessageEnteteCourtier`, 
  `Factures`.`FaxCourtier`            AS `FA_FaxCourtier`, 
  `Factures`.`TelCourtier`            AS `FA_TelCourtier`, 
  `Factures`.`TelSansFraisCourtier`   AS `FA_TelSansFraisCourtier`, 
  IFNULL(`Factures`.`NePasCorriger`,FALSE)	AS `FA_NePasCorriger`, 
  TRIM(`Factures`.`AttDe`)                  AS `FA_AttDe`, 
  TRIM(`Factures`.`Nom`)                    AS `FA_Nom`, 
  TRIM(CONCAT(TRIM(IFNULL(`Factures`.`SalutClient`,'')),' ',TRIM(`Factures`.`Nom`)))   AS `FA_SalutEtNom`, 
  TRIM(`Factures`.`Rue`)                    AS `FA_Rue`, 
  TRIM(`Factures`.`Ville`)                  AS `FA_Ville`, 
  TRIM(`Factures`.`Province`)               AS `FA_Province`, 
  TRIM(CONCAT(TRIM(IFNULL(`Factures`.`Ville`,'')),' ',TRIM(IFNULL(`Factures`.`Province`,'')))) AS `FA_VilleProv`, 
  TRIM(`Factures`.`CodePostal`)             AS `FA_CodePostal`, 
  TRIM(Factures.RemarqueFact)		        AS `FA_RemarqueFact`, 
  IF(CHAR_LENGTH(TRIM(CONCAT(TRIM(IFNULL(Factures.`Ville`,'')),' ',TRIM(IFNULL(Factures.`Province`,'')),' ',TRIM(IFNULL(Factures.`CodePostal`,''))))) > 40,  
  TRIM(CONCAT(TRIM(IFNULL(Factures.`Ville`,'')),' ',TRIM(IFNULL(Factures.`Province`,'')))), 
  TRIM(CONCAT(TRIM(IFNULL(Factures.`Ville`,'')),' ',TRIM(IFNULL(Factures.`Province`,'')),' ',TRIM(IFNULL(Factures.`CodePostal`,''))))) AS VilProvCPNorme,  
  IF(CHAR_LENGTH(TRIM(CONCAT(TRIM(IFNULL(Factures.`Ville`,'')),' ',TRIM(IFNULL(Factures.`Province`,'')),' ',TRIM(IFNULL(Factures.`CodePostal`,''))))) > 40, TRIM(IFNULL(Factures.`CodePostal`,'')),'') AS CPNorme,  
  TRIM(`Factures`.`NomAssure`)              AS `FA_NomAssure`, 
  IF(TRIM(Factures.Nom) = TRIM(`Factures`.`NomAssure`),'',TRIM(`Factures`.`NomAssure`))     AS `FA_NomAssureIfDiff`, 
  IF(TRIM(Factures.Nom) = TRIM(`Factures`.`NomAssure`),'',TRIM(CONCAT(TRIM(IFNULL(`Factures`.`SalutAssure`,'')),' ',TRIM(`Factures`.`NomAssure`))))   AS `FA_SalutEtNomAssure`, 
  CAST(CONCAT('C',`Factures`.`FkFicheClient`,'P',`Factures`.`PKPolice`) AS CHAR CHARSET utf8)            AS `Reference`, 
  `Succursales`.`NomCourtFR`          AS `SU_NomCourt_FR`, 
  `Succursales`.`NomCourtEN`          AS `SU_NomCourt_EN`, 
  `Succursales`.`NomLongFR`           AS `SU_NomLong_FR`, 
  `Succursales`.`NomLongEN`           AS `SU_NomLong_EN`, 
  `Succursales`.`Adresse1`            AS `SU_Adresse1`, 
  `Succursales`.`Adresse2`            AS `SU_Adresse2`, 
  `Succursales`.`MsgEnTeteFR`         AS `SU_MsgEnTete_FR`, 
  `Succursales`.`MsgEnTeteEN`         AS `SU_MsgEnTete_EN`, 
  `Succursales`.`TelBurreau`          AS `SU_TelBurreau`, 
  `Succursales`.`TelFax`              AS `SU_TelFax`, 
  `Succursales`.`TelSansFrais`        AS `SU_TelSansFrais`, 
  `Succursales`.`Courriel`            AS `SU_Courriel`, 
  `Succursales`.`Website`             AS `SU_Website`, 
  GROUP_CONCAT(DISTINCT `G`.`DescCourtFR` ORDER BY `G`.`DescCourtFR` ASC SEPARATOR ' / ') AS `G_DescCourt_FR`, 
  GROUP_CONCAT(DISTINCT `G`.`DescCourtEN` ORDER BY `G`.`DescCourtEN` ASC SEPARATOR ' / ') AS `G_DescCourt_EN`, 
  GROUP_CONCAT(DISTINCT `G`.`DescLongFR` ORDER BY `G`.`DescLongFR` ASC SEPARATOR ' / ') AS `G_DescLong_FR`, 
  GROUP_CONCAT(DISTINCT `G`.`DescLongEN` ORDER BY `G`.`DescLongEN` ASC SEPARATOR ' / ') AS `G_DescLong_EN`, 
  GROUP_CONCAT(DISTINCT `DP`.`Code` ORDER BY `DP`.`Code` ASC SEPARATOR ' / ') AS `DP_Code`, 
  GROUP_CONCAT(DISTINCT `DP`.`Nom` ORDER BY `DP`.`Nom` ASC SEPARATOR ' / ') AS `DP_Nom`, 
  GROUP_CONCAT(DISTINCT `TP`.`TextFR` ORDER BY `TP`.`TextFR` ASC SEPARATOR ' / ') AS `TP_Text_FR`, 
  GROUP_CONCAT(DISTINCT `TP`.`TextEN` ORDER BY `TP`.`TextEN` ASC SEPARATOR ' / ') AS `TP_Text_EN`, 
  CAST(CONCAT(`Succursales`.`Code`,LPAD(`Factures`.`FkFicheClient`,5,'0')) AS CHAR CHARSET utf8) AS `CodeBank_SucCli`, 
  CAST(LPAD(`Factures`.`FkFicheClient`,5,'0') AS CHAR CHARSET utf8) AS `CodeBank_Cli`, 
  CAST(CONCAT(`Succursales`.`Code`,LPAD(`Factures`.`FkFicheClient`,7,'0')) AS CHAR CHARSET utf8) AS `CodeBank7_SucCli`, 
  CAST(LPAD(`Factures`.`FkFicheClient`,7,'0') AS CHAR CHARSET utf8) AS `CodeBank7_Cli`, 
  'Police No:' AS str_PolNo_FR, 
  'Policy No:' AS str_PolNo_EN, 
  'TPA' AS str_TPA_FR, 
  'TPA' AS str_TPA_EN, 
  'Taxable' AS str_Taxable_FR, 
  'Taxable' AS str_Taxable_EN, 
  'Annuel' AS str_Annuel_FR, 
  'Annual' AS str_Annuel_EN, 
  IF(SUM(`Factures`.`HonTotal`)<>0, C.FactHonFR,'') AS str_Hon_FR, 
  IF(SUM(`Factures`.`HonTotal`)<>0, C.FactHonEN,'') AS str_Hon_EN, 
  IF(ROUND(SUM(`Factures`.`FDMontant`),2)<>0, C.FactFraisFR,'') AS str_Frais_FR, 
  IF(ROUND(SUM(`Factures`.`FDMontant`),2)<>0, C.FactFraisEN,'') AS str_Frais_EN, 
  C.FactNotifFR AS str_Notice_FR, 
  C.FactNotifEN AS str_Notice_EN, 
  C.OptionVersement_FR, 
  C.OptionVersement_EN, 
  C.SoldeAnterieurEN AS SoldeAnterieurTexte_EN, 
  C.SoldeAnterieurFR AS SoldeAnterieurTexte_FR, 
  C.NouveauSoldeEN AS NouveauSoldeTexte_EN, 
  C.NouveauSoldeFR AS NouveauSoldeTexte_FR, 
  GROUP_CONCAT(DISTINCT `Cie`.`NomMoyenFR` ORDER BY Pol.IsMaster DESC, `Cie`.`NomMoyenFR` ASC SEPARATOR ' / ') AS `CIE_NomMoyen_FR`, 
  GROUP_CONCAT(DISTINCT `Cie`.`NomMoyenEN` ORDER BY Pol.IsMaster DESC, `Cie`.`NomMoyenEN` ASC SEPARATOR ' / ') AS `CIE_NomMoyen_EN`, 
  Employe.Nom AS EmployerNom, 
  Employe.Prenom AS EmployerPrenom, 
  CONCAT(Employe.Nom,', ', Employe.Prenom) AS EmployerNomPrenom, 
  CONCAT(Employe.Prenom, ' ', Employe.Nom) AS EmployerPrenomNom, 
  Producteur.Nom AS ProducteurNom, 
  Producteur.Prenom AS ProducteurPrenom, 
  CONCAT(Producteur.Nom,', ', Producteur.Prenom) AS ProducteurNomPrenom, 
  CONCAT(Producteur.Prenom, ' ', Producteur.Nom) AS ProducteurPrenomNom, 
  'Acompte' AS str_Acompte_FR, 
  'down payment' AS str_Acompte_EN,  'Code Bancaire' AS str_CodeBank_FR,  'Bank Code' AS str_CodeBank_EN"

    Dim infoClient As DataTable = G_DBConnection.GetDataTable("SELECT C.FKFicheClient,
	C.Rue,
	C.`App`,
	C.`Ville`,
	`GetEmailsFormated`(C.`Courriel`) AS eMail,
	C.`DateDepuisLe`,
	TRIM(CONCAT(ifnull(C.`Prenom`,''),' ',ifnull(C.`Nom`,''))) AS NomClient,
	C.`PKClient`,
	C.`Province`,
	C.`Pays`,
	C.`CodePostal`,
	ifnull(PN.Number,'') AS Telephone
FROM Clients AS C
LEFT JOIN PhoneNumber AS PN
  ON PN.Actif
  AND PN.Main
  AND C.PKClient = PN.FKClient
 WHERE C.PKClient = " & PKClient & ";", False)

    ' The invoice number is passed as pWhere and FKFicheClient as pOrder, together with the column
    ' list and the GROUP BY clause.
    Dim factureInfo As DataTable = G_DBConnection.GetDataTableFromStoredProcedure("SP_V_FactureInfo",
                                                                            New Dictionary(Of String, Object) From {
                                                                              {"pWhere", NoFacture.ToString},
                                                                              {"pOrder", FKFicheClient.ToString},
                                                                              {"pChamps", champsFact},
                                                                              {"pGroup", "GROUP BY `Factures`.`NoFacture`"}
                                                                            })

    Dim Retour As XmlDocument = Nothing

    ' When either the client or the invoice query returns no rows, no invoice request is sent and
    ' Nothing is returned.
    If infoClient.Rows.Count > 0 And factureInfo.Rows.Count > 0 Then


      Dim Client = infoClient.Rows(0)
      Dim Facture = factureInfo.Rows(0)
      ' Lang is fixed here, so only French text columns are read and the locale sent is "FR".
      Dim Lang As String = "FR"

      Dim listLineItem = ""
      Dim MtnTaxe = ""
      Dim cpt As Integer = 0
      ' The taxable summary is added to the policy line's description only when the taxable total
      ' is non-zero.
      If DecimalSimplePin(Facture("FA_TaxableTotal").ToString) <> 0 Then
        MtnTaxe = " - " & Facture("str_Taxable_" & Lang).ToString & "  " & Facture("FA_TaxableTotal").ToString & " $  " & Facture("str_TPA_" & Lang).ToString & "  " & Facture("FA_TaxeTaux").ToString
        MtnTaxe = ValiderText(MtnTaxe)
      End If

      ' Builds up to three line items: the policy amount, FA_HonTotal and FA_FDMontant, each only
      ' when non-zero. The first always has order 0, and cpt counts the items written so far, so
      ' the orders stay consecutive. For example, with no policy amount but both other amounts,
      ' the fees line gets order 0 and the FD line order 1.
      If DecimalSimplePin(Facture("FA_MontantTotal").ToString) <> 0 Then
        ' The parenthesis opened before the company name is closed after MtnTaxe, so the taxable
        ' summary sits inside it. Only this policy line is marked taxable.
        listLineItem = listLineItem & "	    <line_item> 
	    	<description>" & ValiderText(Facture("str_PolNo_" & Lang).ToString & Facture("FA_NoPolice").ToString & vbNewLine & Facture("G_DescLong_" & Lang).ToString) & " " & vbNewLine & ValiderText(Facture("CO_Notes_" & Lang).ToString & " (" & Facture("CIE_NomMoyen_" & Lang).ToString) & MtnTaxe & ")</description> 
		    <order>0</order> 
		    <quantity>1</quantity> 
		    <unit_price>" & DecimalSimplePin(Facture("FA_MontantTotal").ToString) & "</unit_price> 
		    <taxable>true</taxable> 
   	</line_item> 
"
        cpt = cpt + 1
      End If
      If DecimalSimplePin(Facture("FA_HonTotal").ToString) <> 0 Then
        listLineItem = listLineItem & "	<line_item> 
		<description>" & ValiderText(Facture("str_Hon_" & Lang).ToString) & "</description> 
		<order>" & cpt & "</order> 
		<quantity>1</quantity> 
		<unit_price>" & DecimalSimplePin(Facture("FA_HonTotal").ToString) & "</unit_price> 
		<taxable>false</taxable> 
	</line_item> 
"
        cpt = cpt + 1
      End If
      If DecimalSimplePin(Facture("FA_FDMontant").ToString) <> 0 Then
        listLineItem = listLineItem & "	<line_item> 
		<description>" & ValiderText(Facture("str_Frais_" & Lang).ToString) & "</description> 
		<order>" & cpt & "</order> 
		<quantity>1</quantity> 
		<unit_price>" & DecimalSimplePin(Facture("FA_FDMontant").ToString) & "</unit_price> 
		<taxable>false</taxable> 
	</line_item> 
"
        cpt = cpt + 1
      End If

      Dim TypePayment = "" 'full
      ' A non-empty instalment selection switches the invoice to PARTIAL, with payment plan
      ' templates from GetVersement. Otherwise the full amount is due at once. Pre-authorization
      ' is disabled in both cases.
      If Facture("FA_ListSelectionVersement").ToString <> "" Then
        TypePayment = TypePayment & "	<configured_payment_type>PARTIAL</configured_payment_type> 
    <enable_preauthorize>false</enable_preauthorize> 
" & GetVersement(Facture, Facture("str_TPA_" & Lang).ToString)
      Else
        TypePayment = "    <configured_payment_type>FULL</configured_payment_type> 
     <enable_preauthorize>false</enable_preauthorize> "
      End If

      ' The customer's share of bank-account fees is 100 percent unless the ID in the Licences
      ' table equals 4, which makes it 0. Any failure while reading the ID keeps 100.
      Dim ratioInterc = "100"
      Try
        Dim IDLicences As Double = G_DBConnection.GetDataScalarNumeric("SELECT ID FROM Licences;", 0)
        If IDLicences = 4 Then
          ratioInterc = "0"
        End If
      Catch ex As Exception

      End Try

      ' The due date is DateExtension.Max of the effective and invoice dates. The additional
      ' description joins comment, notes and memo on separate lines and is cut to 1015 characters
      ' after escaping. The state is fixed at SENT, and sendNow only sets the send element.
      Dim demande = "<?xml version=""1.0"" encoding=""UTF-8""?> 
<invoice_add_update_model> 
	<customer_id>C" & Client("FKFicheClient").ToString & "-A" & Client("PKClient").ToString & "</customer_id> 
	<period_start_date>" & DateSimplePin(EvrorenCDate(Facture("FA_DateEff").ToString).Date) & "</period_start_date> 
	<period_end_date>" & DateSimplePin(EvrorenCDate(Facture("FA_DateEch").ToString).Date) & "</period_end_date> 
	<invoice_date>" & DateSimplePin(EvrorenCDate(Facture("FA_DateFact").ToString).Date) & "</invoice_date> 
	<invoice_due_date>" & DateSimplePin(DateExtension.Max(EvrorenCDate(Facture("FA_DateEff").ToString), EvrorenCDate(Facture("FA_DateFact").ToString)).Date) & "</invoice_due_date> 
	<invoice_number>" & Facture("FA_NoFacture").ToString & "</invoice_number> 
" & TypePayment & "
	<additional_description>" & Left(ValiderText(Facture("FA_Commentaire").ToString & vbNewLine & Facture("FA_Notes").ToString & vbNewLine & Facture("FA_Memo").ToString), 1015) & "</additional_description> 
	<locale>" & Lang & "</locale> 
	<line_item_models> 
" & listLineItem & "	</line_item_models> 
	<tax_models> 
	    <tax_model> 
	    	<amount>" & DecimalSimplePin(Facture("FA_TaxeMontan").ToString) & "</amount> 
   		<percent>" & DecimalSimplePin(Facture("FA_TaxeTaux").ToString) & "</percent> 
		    <label>" & Facture("str_TPA_" & Lang).ToString & "</label> 
	    </tax_model> 
	</tax_models> 
	<state>SENT</state> 
	<admin_fees_models> 
   	<admin_fees_model> 
	        <customer_fee_percent>100</customer_fee_percent> 
	        <payment_method>CREDIT_CARD</payment_method>  
   	</admin_fees_model>  
   	<admin_fees_model>  
	        <customer_fee_percent>" & ratioInterc & "</customer_fee_percent>  
	        <payment_method>BANK_ACCOUNT</payment_method>  
	    </admin_fees_model> 
	</admin_fees_models> 
	<send>" & IIf(sendNow, "true", "false").ToString & "</send> 
	<currency_code>CAD</currency_code> 
</invoice_add_update_model>"

      Retour = DemandeXML(demande, "invoice/add", InfSimplePIN)
    End If

    ' Only a reply carrying a uuid counts as a created invoice. When the reply has no url, a
    ' payment-form link is built from the base URL and the uuid.
    If Retour IsNot Nothing AndAlso Retour.GetElementsByTagName("uuid").Count > 0 Then
      Dim UrlFacture As String = ""
      If Retour.GetElementsByTagName("url").Count > 0 Then
        UrlFacture = Retour.GetElementsByTagName("url").Item(0).InnerText
      End If
      If UrlFacture = "" Then
        UrlFacture = InfSimplePIN.MessageWebServiceURL & "/customer/payment-form?invoiceId=" & Retour.GetElementsByTagName("uuid").Item(0).InnerText
      End If

      ' Stores the link and uuid on the Operation rows joined to this invoice number and client.
      ' Text values are escaped and the client key is an Integer.
      G_DBConnection.ExecuteNonQueryDistant("UPDATE Operation AS O JOIN Factures AS F ON O.`NoFacture`=F.`NoFacture` AND  O.`FKClient`=F.`FKFicheClient` SET O.SimplePinUrl='" & MySqlHelper.EscapeString(UrlFacture) & "', O.SimplePinUuid='" & MySqlHelper.EscapeString(Retour.GetElementsByTagName("uuid").Item(0).InnerText) & "' WHERE F.NoFacture = '" & MySqlHelper.EscapeString(NoFacture) & "' AND F.FKFicheClient= " & FKFicheClient & ";")
    End If


    Return Retour
  End Function

#Region "VERSEMENT"
  ''' <summary>
  ''' Returns the payment_plan_template_models block, or an empty string when LoadInfoVersement
  ''' yields no rows. Rows are grouped by FKVersement: each distinct value becomes one template, and
  ''' each row in it becomes one scheduled payment.
  ''' </summary>
  Private Function GetVersement(rowFacture As DataRow, lblTaxe As String) As String
    Dim data As DataTable = Versement.LoadInfoVersement(rowFacture, True)
    Dim ListVersement As String = ""

    If data.Rows.Count > 0 Then
      Using dvfacture As New DataView(data)
        ' The distinct FKVersement list is evaluated once, before the loop sets RowFilter, so the
        ' later filters do not change the set of groups being iterated.
        For Each rowVersement As DataRow In dvfacture.ToTable(True, "FKVersement").Rows
          Dim Details As DataView = New DataView(data)
          dvfacture.RowFilter = "FKVersement = " & rowVersement("FKVersement").ToString
          Dim listDetail As String = ""
          ' Each payment amount excludes interest and tax, which are sent separately. For example,
          ' Montant 110, InteretPlan 4 and TaxePlan 6 give an amount of 100.
          For Each rowDetail As DataRow In dvfacture.ToTable.Rows
            listDetail = listDetail & "                <payment_plan_model> 
                    <collect_taxes>true</collect_taxes> 
                    <amount>" & DecimalSimplePin((EvrorenCDec(rowDetail("Montant").ToString) - EvrorenCDec(rowDetail("InteretPlan").ToString) - EvrorenCDec(rowDetail("TaxePlan").ToString)).ToString) & "</amount> 
                    <interest_amount>" & DecimalSimplePin(rowDetail("InteretPlan").ToString) & "</interest_amount> 
                    <scheduled_payment_date>" & DateSimplePin(EvrorenCDate(rowDetail("DatePayment").ToString)) & "</scheduled_payment_date> 
                    <tax_payment_plan_models> 
                        <tax_payment_plan_model> 
                            <label>" & lblTaxe & "</label> 
                            <amount>" & DecimalSimplePin(rowDetail("TaxePlan").ToString) & "</amount> 
                        </tax_payment_plan_model> 
                    </tax_payment_plan_models> 
                </payment_plan_model> 
"
          Next
          ' The interest rate, rounded to two decimals, and the recurrence type are read from the
          ' group's last row, so the rows of a group are expected to share them. Both plan admin
          ' fees are set to 100 percent, whatever the invoice-level bank-account ratio is.
          ListVersement = ListVersement & "        <payment_plan_template_model> 
            <payment_plan_template_settings_model> 
                <annual_interest_percent>" & DecimalSimplePin(Math.Round(EvrorenCDec(dvfacture.ToTable.Rows(dvfacture.ToTable.Rows.Count - 1)("TauxInterest").ToString), 2).ToString) & "</annual_interest_percent> 
                <early_payment_allowed>true</early_payment_allowed> 
                <discount_on_early_payment>false</discount_on_early_payment> 
                <recurrent_type>" & dvfacture.ToTable.Rows(dvfacture.ToTable.Rows.Count - 1)("TypePayment").ToString & "</recurrent_type> 
            </payment_plan_template_settings_model> 
            <admin_fees_models> 
                <admin_fees_model> 
                    <payment_method>CREDIT_CARD</payment_method> 
                    <customer_fee_percent>100</customer_fee_percent> 
                </admin_fees_model> 
                <admin_fees_model> 
                    <payment_method>BANK_ACCOUNT</payment_method> 
                    <customer_fee_percent>100</customer_fee_percent> 
                </admin_fees_model> 
            </admin_fees_models> 
            <payment_plan_models> 
" & listDetail & "            </payment_plan_models> 
        </payment_plan_template_model> 
"
        Next
      End Using
      ListVersement = "    <payment_plan_template_models> 
" & ListVersement & "    </payment_plan_template_models> 
"
    End If

    Return ListVersement
  End Function

#End Region

#End Region



#Region "Demande"
  ''' <summary>
  ''' Every post goes through this method. The XElement from PostWebRequestXML may be a reply, an
  ''' error body, or a Status or ID element. It is turned into an XmlDocument so callers can search
  ''' it by tag name. The request, the path and the reply are then saved to the SimplePinDemande
  ''' table. A logging failure is ignored and does not affect the returned document.
  ''' </summary>
  Public Function DemandeXML(sDemande As String, UrlToUse As String, InfSimplePin As InfoSimplePin) As XmlDocument
    Dim Retour = New XmlDocument
    Retour.Load(New XDocument(PostWebRequestXML(sDemande, UrlToUse, InfSimplePin)).CreateReader)
    Try
      G_DBConnection.Insert("SimplePinDemande", New Dictionary(Of String, String) From {
                            {"Demande", sDemande},
                            {"UrlToUse", UrlToUse},
                            {"Retour", Retour.DocumentElement.OuterXml}
                            })
    Catch ex As Exception

    End Try

    Return Retour
  End Function

  ''' <summary>
  ''' Adds TLS 1.2 and 1.1 to the protocols already enabled for the process and does not restore
  ''' them. On an HTTP error, the error body is parsed and returned. Without a response or with an
  ''' empty body, and on any other failure, it returns Nothing.
  ''' </summary>
  Private Function getWebRequest(sDemande As String, InfSimplePin As InfoSimplePin) As XmlDocument
    Dim previous As SecurityProtocolType = ServicePointManager.SecurityProtocol
    ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12 Or SecurityProtocolType.Tls11 Or previous
    Dim jsonReponse As XElement
    jsonReponse = <ID/>

    Try
      ' The path is appended to the base URL, which ExtractInfoSimplePIN makes sure ends with "/".
      Dim request As HttpWebRequest = WebRequest.Create(InfSimplePin.MessageWebServiceURL & sDemande)

      request.ContentType = "application/x-www-form-urlencoded"
      request.Method = "GET"
      request.Accept = "application/xml"

      request.Headers("Authorization") = InfSimplePin.Authorization
      request.Headers("Token") = InfSimplePin.Token


      ' GetResponse throws a WebException for HTTP error status codes, so error replies are
      ' handled in the catch below.
      Dim reponse As HttpWebResponse = request.GetResponse()
      Dim texteReponseJson As String = New StreamReader(reponse.GetResponseStream()).ReadToEnd()
      jsonReponse = XElement.Parse(texteReponseJson)

      Dim Retour = New XmlDocument
      Retour.LoadXml(texteReponseJson)
      Return Retour

    Catch ex As WebException

      jsonReponse.Add(<Status><%= "FAIL: erreur trouvé: " & ex.ToString %></Status>)
      MsgBox("Error: " & ex.ToString)
      Dim reponse As String = If(ex.Response Is Nothing, String.Empty, New StreamReader(ex.Response.GetResponseStream()).ReadToEnd())
      If reponse = String.Empty Then Return Nothing
      jsonReponse = XElement.Parse(reponse)

      Dim RetourError = New XmlDocument
      RetourError.LoadXml(reponse)
      Return RetourError

    Catch ex As Exception
      ' A timeout is recognized by French or English wording in the exception text. Only other
      ' errors are shown to the user.
      If ex.ToString.ToLower.Contains("délai d'attente") Or ex.ToString.ToLower.Contains("expir") Or ex.ToString.ToLower.Contains("timed out") Then jsonReponse.Add(<Status><%= "FAIL: erreur trouvé: " & ex.ToString %></Status>) Else MsgBox("Error: " & ex.ToString)
      Return Nothing
    End Try
  End Function

  ''' <summary>
  ''' Always returns an element. On success it is the parsed response. On an HTTP error it is the
  ''' parsed error body, or a FAIL Status element when the body is empty or no response came (refused
  ''' connection, unknown host, time-out). On any other failure it is an ID element, with a Status child only
  ''' for timeouts.
  ''' </summary>
  Private Function PostWebRequestXML(sCommand As String, UrlToUse As String, InfSimplePin As InfoSimplePin) As XElement
    Dim previous As SecurityProtocolType = ServicePointManager.SecurityProtocol
    ' The protocol flags are ORed into the process-wide ServicePointManager setting and never
    ' restored, so later connections from the process keep them.
    ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12 Or SecurityProtocolType.Tls11 Or previous
    Dim jsonReponse As XElement
    jsonReponse = <ID/>

    Try
      Dim request As HttpWebRequest = WebRequest.Create(InfSimplePin.MessageWebServiceURL & UrlToUse)

      request.ContentType = "application/xml"
      request.Method = "POST"
      request.Accept = "application/xml"

      request.Headers("Authorization") = InfSimplePin.Authorization
      request.Headers("Token") = InfSimplePin.Token

      Dim encoder As New UTF8Encoding()

      ' ContentLength is set from the UTF-8 byte count, not the character count, because accented
      ' characters take more than one byte. For example, "é" is one character but two bytes.
      Dim bytes() As Byte = encoder.GetBytes(sCommand)
      request.ContentLength = bytes.Length
      Dim newStream As Stream = request.GetRequestStream()
      newStream.Write(bytes, 0, bytes.Length)
      newStream.Close()


      ' As in getWebRequest, HTTP error statuses arrive here as a WebException.
      Dim reponse As HttpWebResponse = request.GetResponse()
      Dim texteReponse As String = New StreamReader(reponse.GetResponseStream()).ReadToEnd()
      jsonReponse = XElement.Parse(texteReponse)
      Return jsonReponse

    Catch ex As WebException
      ' A failed request is appended to a daily text file before the reply is examined.
      SaveQuerryError(sCommand, ex.Message.ToString & vbNewLine & ex.Status)
      Dim reponse As String = If(ex.Response Is Nothing, String.Empty, New StreamReader(ex.Response.GetResponseStream()).ReadToEnd())
      If reponse = String.Empty Then
        reponse = "<Status>FAIL: Inconnu</Status>"
      End If
      ' The error body must be XML, because a non-XML body makes XElement.Parse throw out of this
      ' handler to the caller.
      jsonReponse = XElement.Parse(reponse)

      MsgBox("Error: " & ex.ToString & vbNewLine & vbNewLine & jsonReponse.ToString)
      Return jsonReponse

    Catch ex As Exception
      SaveQuerryError(sCommand, ex.Message.ToString)
      ' A timeout is detected by French or English wording in the exception text and is not shown
      ' to the user. Any other failure is shown in a message box.
      If ex.ToString.ToLower.Contains("délai d'attente") Or ex.ToString.ToLower.Contains("expir") Or ex.ToString.ToLower.Contains("timed out") Then jsonReponse.Add(<Status><%= "FAIL: erreur trouvé: " & ex.ToString %></Status>) Else MsgBox("Error: " & ex.ToString)
      Return jsonReponse
    End Try
  End Function

  ''' <summary>
  ''' Appends the request and the message to a file named after the day, in a folder per year and
  ''' month under g_FolderIntermediaireLocalApp. The folder is created when missing. Month and day
  ''' are not zero-padded.
  ''' </summary>
  Private Sub SaveQuerryError(Querry As String, ErrorMsg As String)
    Dim ReposPathFromReglages As String = g_FolderIntermediaireLocalApp & Now.Year & "\" & Now.Month & "\"
    Dim Datage As String = Now.Day & ".SimplePIN.txt"
    If Not IO.Directory.Exists(ReposPathFromReglages) Then
      IO.Directory.CreateDirectory(ReposPathFromReglages)
    End If

    ' Each logged error delays the calling thread by 250 ms.
    System.Threading.Thread.Sleep(250)

    System.IO.File.AppendAllText(ReposPathFromReglages & Datage, vbNewLine & Now.ToMysqlTimeString & vbNewLine & Querry & vbNewLine & ErrorMsg & vbNewLine)
  End Sub
#End Region

#Region "VALIDATION & CORRECTION"
  ''' <summary>
  ''' Returns an empty string for dates on or before the first day of 1900, which addCustomer uses
  ''' to detect a missing date. Otherwise the time is shifted by a fixed five hours and given a Z
  ''' suffix, so a time of 00:00 is sent as 05:00:00.000Z.
  ''' </summary>
  Public Function DateSimplePin(dte As Date) As String
    If Not IsDate(dte) Then Return String.Empty
    If dte <= DateSerial(1900, 1, 1) Then Return String.Empty
    Return dte.AddHours(5).ToString("yyyy-MM-ddTHH:mm:ss") & ".000Z"
  End Function

  ''' <summary>
  ''' Returns one of two fixed codes. Quebec spellings match as substrings: QC, PQ, QUEBEC or
  ''' QUÉBEC. Ontario matches "ONTARIO" anywhere, or exactly "ON" after removing spaces, dots and
  ''' commas, so "O.N." also matches. Anything else shows a message and falls back to the Quebec
  ''' code.
  ''' </summary>
  Public Function ProvinceSimplePin(prov As String) As String
    Dim provinceID = "6115047"

    If prov.ToUpper.Contains("QC") Or prov.ToUpper.Contains("PQ") Or prov.ToUpper.Contains("QUEBEC") Or prov.ToUpper.Contains("QUÉBEC") Then
      provinceID = "6115047"
    ElseIf prov.ToUpper.Contains("ONTARIO") Or prov.ToUpper.Replace(" ", "").Replace(".", "").Replace(",", "").ToUpper = "ON" Then
      provinceID = "6093943"
    Else
      MsgBox("Contacter evroren car problème avec la province")
    End If

    Return provinceID
  End Function

  ''' <summary>
  ''' Only Canada is mapped. It matches "CANADA" anywhere, "CA" after removing spaces, dots and
  ''' commas, or a blank value. Any other country shows a message and still returns the Canadian
  ''' code.
  ''' </summary>
  Public Function PaysSimplePin(pays As String) As String
    Dim paysID = "6251999"

    If pays.ToUpper.Contains("CANADA") Or pays.Replace(" ", "").Replace(".", "").Replace(",", "").ToUpper = "CA" Or pays.Trim = "" Then
      paysID = "6251999"
    Else
      MsgBox("Contacter evroren car problème avec la province")
    End If

    Return paysID
  End Function

  ''' <summary>
  ''' Keeps the formatted number only when it is exactly 12 characters after dropping "(" and
  ''' turning ")" into a space. For example, "(123)456-7890" becomes "123 456-7890". Any other
  ''' length gives an empty string.
  ''' </summary>
  Public Function PhoneSimplePin(tel As String) As String
    Dim Retour As String = StringExtension.FormatedPhoneNumber(tel.Trim).Replace("(", "").Replace(")", " ")
    If Retour.Length <> 12 Then
      Retour = String.Empty
    End If
    Return Retour
  End Function

  ''' <summary>
  ''' Removes "$", "%" and spaces. Commas are dropped only when a period is also present, treating
  ''' them as thousands separators, so "1,234.50 $" becomes "1234.50". An empty input becomes 0. The
  ''' cleaned string is converted to Decimal on return by the implicit conversion, which follows the
  ''' current culture.
  ''' </summary>
  Public Function DecimalSimplePin(nb As String) As Decimal
    If nb.ToString = "" Then nb = "0"
    nb = nb.Replace("$", "").Replace("%", "").Replace(" ", "").Trim
    If nb.Contains(",") And nb.Contains(".") Then
      nb = nb.Replace(",", "")
    End If
    Return nb
  End Function

  ''' <summary>
  ''' Escapes only &amp;, &lt; and &gt; for use as XML element text. &amp; is replaced first, so the
  ''' entities made by the later replacements are not escaped again.
  ''' </summary>
  Public Function ValiderText(str As String) As String
    Return str.Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;")
  End Function

#End Region

#Region "Payment"
  ''' <summary>
  ''' Requests an embeddable payment form for an invoice uuid, offering bank account and credit
  ''' card, and returns its url or an empty string. The locale is sent in lower case. InfSimplePIN
  ''' is passed ByRef but not changed here.
  ''' </summary>
  Public Function GetPopupPaiment(uuID As String, Lang As String, ByRef InfSimplePIN As InfoSimplePin) As String
    Dim demande As String

    demande = "<?xml version=""1.0"" encoding=""UTF-8""?> 
<payment_form> 
  <uuid>" & uuID & "</uuid> 
  <background_color>null</background_color> 
  <iframe_width>500</iframe_width> 
  <locale>" & Lang.ToLower & "</locale> 
  <payment_methods>
     <payment_method>BANK_ACCOUNT</payment_method> 
     <payment_method>CREDIT_CARD</payment_method> 
  </payment_methods> 
  <show_download_invoice>true</show_download_invoice> 
  <show_download_receipt>true</show_download_receipt> 
</payment_form>"
    Dim retour = DemandeXML(demande, "invoice/payment_form", InfSimplePIN)
    ' DemandeXML returns a document built from an element, so the result depends only on whether a
    ' url element is present.
    If retour.GetElementsByTagName("url").Count > 0 Then
      Return retour.GetElementsByTagName("url").Item(0).InnerText
    End If

    Return String.Empty
  End Function
#End Region

End Module
End Namespace
