' Sends auto insurance slip requests to a web service as XML over HTTP POST. Connect posts a
' sign-in request and keeps the returned token in m_Token. SendCarteRose then builds an eSlip
' request from one DataRow, using helper functions for the producer, the insured, the policy and
' each vehicle. It posts that request with the token as a bearer header, so Connect must succeed
' first. Every post goes through Demande and PostWebRequest, which turn any exception into a reply
' with a FAIL Status instead of throwing. Text fields such as names and addresses are escaped by
' ValiderText, and the steps are logged through Addlog to a file and a text box.
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Xml
Imports System.Windows.Forms
Imports BelmeRen

Public Class CSIOeDelivery
    Implements IDisposable


    Dim m_User As String = String.Empty
    Dim m_Pwd As String = String.Empty
    Dim m_Progress As ProgressBar
    Dim m_txtLog As TextBox
    ''' <summary>
    ''' Stays empty until Connect succeeds and the reply has a Token element. SendCarteRose sends it
    ''' as "Bearer " plus the token, so an empty value sends just "Bearer ".
    ''' </summary>
    Dim m_Token As String = String.Empty
    ''' <summary>
    ''' Both endpoint URLs take their base from the eDeliveryUrl setting, or from a built-in base
    ''' address when the setting is absent, with fixed paths appended. They are computed once, when
    ''' the object is created.
    ''' </summary>
    Dim m_MessageWebServiceURLSignIn As String = mEvroren.g_Settings.ValueOr("eDeliveryUrl", "https://web.myproofofinsurance.ca") & "/api/integration/login"
    Dim m_MessageWebServiceURLSend As String = mEvroren.g_Settings.ValueOr("eDeliveryUrl", "https://web.myproofofinsurance.ca") & "/api/integration/eslip"
    ''' <summary>
    ''' Read by Addlog, which checks its Length: an empty string turns file logging off, so it must
    ''' be a string and not Nothing.
    ''' </summary>
    Dim m_LogFles As String


    ''' <summary>
    ''' Only stores the arguments; no network call happens until Connect.
    ''' </summary>
    Public Sub New(ByVal eDeliveryUser As String, ByVal eDeliveryPwd As String, ByVal LogFile As String, ByRef progress As ProgressBar, ByRef txtLog As TextBox)
        m_User = eDeliveryUser
        m_Pwd = eDeliveryPwd
        m_LogFles = LogFile
        m_Progress = progress
        m_txtLog = txtLog

    End Sub

    Public Function Connect() As Boolean
        Dim Result As Boolean = False
        Dim strDemande As String
        ' User and password go through ValiderText, so characters such as & or < cannot break the
        ' request XML.
        strDemande = "<LoginRequest> " & vbCrLf &
                     "  <CommandType>SignIn</CommandType> " & vbCrLf &
                     "  <UserId>" & ValiderText(m_User) & "</UserId> " & vbCrLf &
                     "  <Password>" & ValiderText(m_Pwd) & "</Password> " & vbCrLf &
                     "</LoginRequest>"

        ' Logs the user name and local time only; the password is not logged.
        Addlog("Connect : " & m_User & " (" & Now.ToString & ")")
        Dim ResultDeDemande As XmlDocument

        ' True selects the login URL. Network and parse errors come back as a document whose
        ' Status starts with FAIL, and that falls into the ElseIf branch below.
        ResultDeDemande = Demande(strDemande, True)

        ' The token is cleared before each attempt, so a failed reconnect does not leave an
        ' earlier token in use.
        m_Token = String.Empty
        ' Status is compared to SUCCESS without regard to case. A success reply with no Token
        ' element still returns True, but with an empty token.
        If ResultDeDemande.GetElementsByTagName("Status").Count > 0 _
                AndAlso ResultDeDemande.GetElementsByTagName("Status").Item(0).InnerText.ToString().ToUpper() = "SUCCESS" Then
            Addlog("Etat de la connection: " & ResultDeDemande.GetElementsByTagName("Status").Item(0).InnerText.ToString())
            Result = True
            If ResultDeDemande.GetElementsByTagName("Token").Count > 0 Then
                m_Token = ResultDeDemande.GetElementsByTagName("Token").Item(0).InnerText.ToString()
            End If
        ElseIf ResultDeDemande.GetElementsByTagName("Status").Count > 0 Then
            Addlog("Etat de la connection: FAIL (" & ResultDeDemande.GetElementsByTagName("Status").Item(0).InnerText.ToString() & ")")
        Else
            Addlog("Etat de la connection: FAIL")
        End If


        Return Result
    End Function

    ''' <summary>
    ''' Returns an empty string on success. Otherwise it returns the reply's text, which for local
    ''' failures is the FAIL message set by PostWebRequest. Each call sends a fresh GUID as RqUID
    ''' and today's date as TransactionRequestDt.
    ''' </summary>
    Public Function SendCarteRose(ByVal rwData As DataRow, ByVal isNouv As Boolean, ByVal CodeBK As String,
                                  ByVal PhoneNumer As String, ByVal email As String, ByVal CodeLangue As String, ByVal InfoBase32 As String) As String
        Dim RqUID As Guid = Global.System.Guid.NewGuid()
        Dim Vehicules As String
        Dim guid As String = RqUID.ToString
        Vehicules = String.Empty
        ' A non-empty Flotte column replaces the vehicle list with a single PCVEH that holds only
        ' a description. Otherwise up to four vehicles are read from AutoSerie1 to AutoSerie4, and
        ' slots with an empty serial are skipped.
        If rwData("Flotte").ToString <> "" Then
            Vehicules = Vehicules & vbTab & "<csio:PCVEH> " & vbCrLf &
                             vbTab & vbTab & "<Description>" & ValiderText(rwData("Flotte").ToString()) & "</Description> " & vbCrLf &
                             vbTab & "</csio:PCVEH>"
        Else
            Dim VehV() As String
            For VehNb As Integer = 1 To 4
                If rwData("AutoSerie" & VehNb).ToString <> "" Then

                    ' The "/ -----" suffix guarantees at least two parts. "ABC/XYZ" gives make ABC
                    ' and model XYZ, while "ABC" alone gives make ABC and model "-----".
                    VehV = Split(rwData("AutoMarque" & VehNb).ToString & "/ -----", "/")
                    Vehicules = Vehicules & CarteRoseVehicule(VehV(0).Trim(), VehV(1).Trim(), rwData("AutoAnnee" & VehNb).ToString, rwData("AutoSerie" & VehNb).ToString)

                End If

            Next
        End If

        Dim FileAttachmentInfo As String = String.Empty
        ' The attachment block is added only when content is supplied. InfoBase32 is inserted
        ' without escaping, as a PDF named CarteRose.pdf.
        If InfoBase32.Length > 0 Then
            FileAttachmentInfo = "" & vbTab & "<FileAttachmentInfo>" & vbCrLf &
                                 vbTab & vbTab & "<AttachmentDesc>Carte rose</AttachmentDesc>" & vbCrLf &
                                 vbTab & vbTab & "<AttachmentTypeCd>csio:DEC</AttachmentTypeCd>" & vbCrLf &
                                 vbTab & vbTab & "<AttachmentFilename>CarteRose.pdf</AttachmentFilename> " & vbCrLf &
                                 vbTab & vbTab & "<AttachmentContent>" & InfoBase32 & "</AttachmentContent> " & vbCrLf &
                                 vbTab & "</FileAttachmentInfo> " & vbCrLf


        End If


        Dim strDemande As String
        ' Sections are emitted in this order: header, Producer, InsuredOrPrincipal, PartialPolicy,
        ' purpose code, vehicles, attachment. The producer name column depends on the language
        ' code (NomSucc_ plus CodeLangue), and isNouv picks NBS, otherwise RWL.
        strDemande = "<?xml version=""1.0"" encoding=""UTF-8""?>" & vbCrLf &
                     "<eSlipRq xmlns=""http://www.ACORD.org/standards/PC_Surety/ACORD1/xml/"" xmlns:csio=""http://www.CSIO.org/standards/PC_Surety/CSIO1/xml/"" xmlns:acme=""http://www.ACME.org/standards/PC_Surety/ACME1/xml/"" xmlns:xsi=""http://www.w3.org/2001/XMLSchema-instance"" xsi:schemaLocation=""http://www.CSIO.org/standards/PC_Surety/CSIO1/xml/ CSIO-v1-0-0-eSlip.xsd""> " & vbCrLf &
                     "" & vbTab & "<RqUID>" & guid & "</RqUID>" & vbCrLf &
                     "" & vbTab & "<TransactionRequestDt>" & Now.ToString("yyyy-MM-dd") & "</TransactionRequestDt> " & vbCrLf &
                     "" & vbTab & "<TransactionSeqNumber>1</TransactionSeqNumber> " & vbCrLf &
                     CarteRoseProducer(rwData("NomSucc_" & CodeLangue).ToString, rwData("RueCourtier").ToString, rwData("AppCourtier").ToString,
                                       rwData("VilleCourtier").ToString, rwData("ProvCourtier").ToString, rwData("CPCourtier").ToString, CodeBK) &
                    CarteRoseInsuredOrPrincipal(Trim(rwData("NomAssure1").ToString & " " & rwData("NomAssure2").ToString),
                                                rwData("Rue").ToString, rwData("App").ToString, rwData("Ville").ToString,
                                                rwData("Province").ToString, rwData("CodePostal").ToString,
                                                PhoneNumer, email, CodeLangue) &
                    CarteRosePartialPolicy(rwData("NoPolice").ToString, mEvroren.EvrorenCDate(rwData("DateDebutDate")), mEvroren.EvrorenCDate(rwData("DateFinDate")),
                                           rwData("CodeCieCSIO").ToString, rwData("NomCie").ToString, rwData("RueCie").ToString,
                                           rwData("AppCie").ToString, rwData("VilleCie").ToString, rwData("ProvCie").ToString, rwData("CPCie").ToString) &
                    "" & vbTab & vbTab & "<BusinessPurposeTypeCd>csio:" & IIf(isNouv, "NBS", "RWL").ToString & "</BusinessPurposeTypeCd> " & vbCrLf &
                    Vehicules &
                    FileAttachmentInfo &
                    "</eSlipRq>"


        Dim ResultDeDemande As XmlDocument
        ' False selects the send URL and adds the Accept header and the bearer token.
        ResultDeDemande = Demande(strDemande, False)
        ' Si MsgStatusCd = "success" c'est bon
        If ResultDeDemande.GetElementsByTagName("MsgStatusCd").Count > 0 AndAlso ResultDeDemande.GetElementsByTagName("MsgStatusCd").Item(0).InnerText.ToString().ToUpper() = "SUCCESS" Then
            Return String.Empty
        End If

        ' InnerText joins every text node of the reply without separators, so a reply with several
        ' fields comes back run together.
        Return ResultDeDemande.InnerText

    End Function
    ''' <summary>
    ''' codeBK is placed in OtherId under the CsioNetId type without escaping. Addr2 is emitted only
    ''' when the suite field is non-blank. City and province pass through validateVille and
    ''' validateProv before escaping.
    ''' </summary>
    Private Function CarteRoseProducer(ByVal NomCourtier As String, ByVal RueCourtier As String, ByVal AppCourtier As String,
                                      ByVal VilleCourtier As String, ByVal ProvCourtier As String, ByVal CPCourtier As String, ByVal codeBK As String) As String
        Return "" & vbTab & "<Producer> " & vbCrLf &
                    vbTab & vbTab & "<ItemIdInfo> " & vbCrLf &
                    vbTab & vbTab & vbTab & "<OtherIdentifier> " & vbCrLf &
                    vbTab & vbTab & vbTab & vbTab & "<OtherIdTypeCd>csio:CsioNetId</OtherIdTypeCd> " & vbCrLf &
                    vbTab & vbTab & vbTab & vbTab & "<OtherId>" & codeBK & "</OtherId> " & vbCrLf &
                    vbTab & vbTab & vbTab & "</OtherIdentifier> " & vbCrLf &
                    vbTab & vbTab & "</ItemIdInfo> " & vbCrLf &
                    vbTab & vbTab & "<GeneralPartyInfo> " & vbCrLf &
                    vbTab & vbTab & vbTab & "<NameInfo> " & vbCrLf &
                    vbTab & vbTab & vbTab & vbTab & "<CommlName> " & vbCrLf &
                    vbTab & vbTab & vbTab & vbTab & vbTab & "<CommercialName>" & ValiderText(NomCourtier) & " </CommercialName> " & vbCrLf &
                    vbTab & vbTab & vbTab & vbTab & "</CommlName> " & vbCrLf &
                    vbTab & vbTab & vbTab & "</NameInfo> " & vbCrLf &
                    vbTab & vbTab & vbTab & "<Addr> " & vbCrLf &
                    vbTab & vbTab & vbTab & vbTab & "<Addr1>" & ValiderText(RueCourtier) & "</Addr1> " & vbCrLf &
               IIf(AppCourtier.Trim() <> "", vbTab & vbTab & vbTab & vbTab & "<Addr2>" & ValiderText(AppCourtier) & "</Addr2> " & vbCrLf, "").ToString &
                    vbTab & vbTab & vbTab & vbTab & "<City>" & ValiderText(validateVille(VilleCourtier)) & "</City> " & vbCrLf &
                    vbTab & vbTab & vbTab & vbTab & "<StateProvCd>" & ValiderText(validateProv(ProvCourtier)) & "</StateProvCd> " & vbCrLf &
                    vbTab & vbTab & vbTab & vbTab & "<PostalCode>" & ValiderText(CPCourtier) & "</PostalCode> " & vbCrLf &
                    vbTab & vbTab & vbTab & "</Addr> " & vbCrLf &
                    vbTab & vbTab & "</GeneralPartyInfo> " & vbCrLf &
                    vbTab & "</Producer> " & vbCrLf

    End Function
    ''' <summary>
    ''' Returns QC when the text contains QU in any case, equals PQ once dots and spaces are
    ''' removed, or is blank. For example, "p.q." and "Quebec" both give QC, while "ON " gives "ON".
    ''' </summary>
    Private Function validateProv(ByVal str As String) As String
        If str.ToUpper.Contains("QU") Or str.ToUpper.Replace(".", "").Replace(" ", "") = "PQ" Or str.Trim = "" Then
            Return "QC"
        End If
        Return str.Trim()
    End Function

    ''' <summary>
    ''' Removes a trailing province code and then a trailing comma, so "Laval, QC" becomes "Laval,"
    ''' and then "Laval". The check ignores case, so any city text ending in qc or pq loses those
    ''' two letters.
    ''' </summary>
    Private Function validateVille(ByVal str As String) As String
        str = str.Trim
        If str.ToUpper.EndsWith("QC") Or str.ToUpper.EndsWith("PQ") Then
            str = str.Remove(str.Length - 2).Trim
        End If

        ' str is already trimmed at this point, so str.Trim.Length equals str.Length and exactly
        ' the comma is removed.
        If str.EndsWith(",") Then
            str = str.Remove(str.Trim.Length - 1).Trim
        End If

        Return str
    End Function

    ''' <summary>
    ''' The phone block appears only for a non-empty number. The email element is always written,
    ''' even when empty, and LanguageCd is written without escaping.
    ''' </summary>
    Private Function CarteRoseInsuredOrPrincipal(ByVal NomAssurer As String, ByVal RueAssurer As String, ByVal AppAssurer As String,
                                      ByVal VilleAssurer As String, ByVal ProvAssurer As String, ByVal CPAssurer As String,
                                      ByVal PhoneAssurer As String, ByVal EmailAssurer As String, ByVal LangueAssurer As String) As String
        Dim Phone As String = String.Empty
        If PhoneAssurer <> "" Then
            Phone = vbTab & vbTab & vbTab & vbTab &
                       "<PhoneInfo> " & vbCrLf &
                       vbTab & vbTab & vbTab & vbTab & vbTab &
                       "<PhoneNumber>" & ValiderText(PhoneAssurer) & "</PhoneNumber> " & vbCrLf &
                       vbTab & vbTab & vbTab & vbTab & "</PhoneInfo> " & vbCrLf
        End If


        Return vbTab & "<InsuredOrPrincipal> " & vbCrLf &
               vbTab & vbTab & "<GeneralPartyInfo> " & vbCrLf &
               vbTab & vbTab & vbTab & "<NameInfo> " & vbCrLf &
               vbTab & vbTab & vbTab & vbTab & "<CommlName> " & vbCrLf &
               vbTab & vbTab & vbTab & vbTab & vbTab & "<CommercialName>" & ValiderText(NomAssurer) & "</CommercialName> " & vbCrLf &
               vbTab & vbTab & vbTab & vbTab & "</CommlName> " & vbCrLf &
               vbTab & vbTab & vbTab & "</NameInfo> " & vbCrLf &
               vbTab & vbTab & vbTab & "<Addr> " & vbCrLf &
               vbTab & vbTab & vbTab & vbTab & "<Addr1>" & ValiderText(RueAssurer) & "</Addr1> " & vbCrLf &
               IIf(AppAssurer.Trim() <> "", vbTab & vbTab & vbTab & vbTab & "<Addr2>" & ValiderText(AppAssurer) & "</Addr2> " & vbCrLf, "").ToString &
               vbTab & vbTab & vbTab & vbTab & "<City>" & ValiderText(validateVille(VilleAssurer)) & "</City> " & vbCrLf &
               vbTab & vbTab & vbTab & vbTab & "<StateProvCd>" & ValiderText(validateProv(ProvAssurer)) & "</StateProvCd> " & vbCrLf &
               vbTab & vbTab & vbTab & vbTab & "<PostalCode>" & ValiderText(CPAssurer) & "</PostalCode> " & vbCrLf &
               vbTab & vbTab & vbTab & "</Addr> " & vbCrLf &
               vbTab & vbTab & vbTab & "<Communications> " & vbCrLf &
               Phone &
               vbTab & vbTab & vbTab & vbTab & "<EmailInfo> " & vbCrLf &
               vbTab & vbTab & vbTab & vbTab & vbTab & "<EmailAddr>" & ValiderText(EmailAssurer) & "</EmailAddr> " & vbCrLf &
               vbTab & vbTab & vbTab & vbTab & "</EmailInfo> " & vbCrLf &
               vbTab & vbTab & vbTab & vbTab & "<LanguageCd>" & LangueAssurer & "</LanguageCd> " & vbCrLf &
               vbTab & vbTab & vbTab & "</Communications> " & vbCrLf &
               vbTab & vbTab & "</GeneralPartyInfo> " & vbCrLf &
               vbTab & "</InsuredOrPrincipal> " & vbCrLf

    End Function

    Private Function CarteRosePartialPolicy(ByVal NoPolice As String, ByVal DateEffPolice As Date, ByVal DateEchPolice As Date,
                                      ByVal CieCodePolice As String, ByVal CieNamePolice As String, ByVal RueCie As String, ByVal AppCie As String,
                                      ByVal VilleCie As String, ByVal ProvCie As String, ByVal CPCie As String) As String
        ' A company code of DIV, in any case, is sent as OT3; every other code is passed on
        ' unchanged apart from escaping.
        If (CieCodePolice.ToUpper() = "DIV") Then
            CieCodePolice = "OT3"
        End If
        ' Both dates are written as yyyy-MM-dd. The policy number is inserted without ValiderText.
        Return "" & vbTab & "<PartialPolicy> " & vbCrLf &
               vbTab & vbTab & "<PolicyNumber>" & NoPolice & "</PolicyNumber> " & vbCrLf &
               vbTab & vbTab & "<LOBCd>csio:AUTO</LOBCd> " & vbCrLf &
               vbTab & vbTab & "<ContractTerm> " & vbCrLf &
               vbTab & vbTab & vbTab & "<EffectiveDt>" & DateEffPolice.ToString("yyyy-MM-dd") & "</EffectiveDt> " & vbCrLf &
               vbTab & vbTab & vbTab & "<ExpirationDt>" & DateEchPolice.ToString("yyyy-MM-dd") & "</ExpirationDt> " & vbCrLf &
               vbTab & vbTab & "</ContractTerm> " & vbCrLf &
               vbTab & vbTab & "<csio:CompanyCd>" & ValiderText(CieCodePolice) & "</csio:CompanyCd> " & vbCrLf &
               vbTab & vbTab & "<GeneralPartyInfo> " & vbCrLf &
               vbTab & vbTab & vbTab & "<NameInfo> " & vbCrLf &
               vbTab & vbTab & vbTab & vbTab & "<CommlName> " & vbCrLf &
               vbTab & vbTab & vbTab & vbTab & vbTab & "<CommercialName>" & ValiderText(CieNamePolice) & "</CommercialName> " & vbCrLf &
               vbTab & vbTab & vbTab & vbTab & vbTab & "</CommlName> " & vbCrLf &
               vbTab & vbTab & vbTab & vbTab & "</NameInfo> " & vbCrLf &
               vbTab & vbTab & vbTab & "<Addr> " & vbCrLf &
               vbTab & vbTab & vbTab & vbTab & "<Addr1>" & ValiderText(RueCie) & "</Addr1> " & vbCrLf &
               IIf(AppCie.Trim() <> "", vbTab & vbTab & vbTab & vbTab & "<Addr2>" & ValiderText(AppCie) & "</Addr2> " & vbCrLf, "").ToString &
               vbTab & vbTab & vbTab & vbTab & "<City>" & ValiderText(validateVille(VilleCie)) & "</City> " & vbCrLf &
               vbTab & vbTab & vbTab & vbTab & "<StateProvCd>" & ValiderText(validateProv(ProvCie)) & "</StateProvCd> " & vbCrLf &
               vbTab & vbTab & vbTab & vbTab & "<PostalCode>" & ValiderText(CPCie) & "</PostalCode> " & vbCrLf &
               vbTab & vbTab & vbTab & "</Addr> " & vbCrLf &
               vbTab & vbTab & "</GeneralPartyInfo> " & vbCrLf &
               vbTab & "</PartialPolicy> " & vbCrLf

    End Function

    ''' <summary>
    ''' All four values are escaped. The model year is passed as text, so whatever the row holds is
    ''' sent as it is.
    ''' </summary>
    Private Function CarteRoseVehicule(ByVal Marque As String, ByVal Model As String, ByVal Annee As String, ByVal Serie As String) As String
        Return vbTab & "<csio:PCVEH> " & vbCrLf &
               vbTab & vbTab & "<Manufacturer>" & ValiderText(Marque) & "</Manufacturer> " & vbCrLf &
               vbTab & vbTab & "<Model>" & ValiderText(Model) & "</Model> " & vbCrLf &
               vbTab & vbTab & "<ModelYear>" & ValiderText(Annee) & "</ModelYear> " & vbCrLf &
               vbTab & vbTab & "<VehIdentificationNumber>" & ValiderText(Serie) & "</VehIdentificationNumber> " & vbCrLf &
               vbTab & "</csio:PCVEH> " & vbCrLf

    End Function
    Private Function ValiderText(ByVal str As String) As String

        ' "&" must be replaced first. Otherwise the "&" inside "&lt;" and "&gt;" would be escaped
        ' again. For example, "A&B<C" becomes "A&amp;B&lt;C".
        Return str.Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;")
    End Function

    ''' <summary>
    ''' File logging is skipped when m_LogFles is empty. The text box shows the newest lines first
    ''' because each entry is inserted at position 0.
    ''' </summary>
    Private Sub Addlog(ByVal tx As String)
        If Not tx.EndsWith(ControlChars.CrLf) Then tx &= ControlChars.CrLf
        If m_LogFles.Length > 0 Then
            File.AppendAllText(m_LogFles, tx)
        End If
        If (Not m_txtLog Is Nothing) Then
            m_txtLog.Text = m_txtLog.Text.Insert(0, tx)
        End If
    End Sub

    ''' <summary>
    ''' The XElement reply is wrapped in an XDocument and read into an XmlDocument, so callers can
    ''' search it with GetElementsByTagName.
    ''' </summary>
    Private Function Demande(ByVal sDemande As String, ByVal SignIn As Boolean) As XmlDocument
        Dim oResult As XmlDocument = New XmlDocument()
        oResult.Load(New System.Xml.Linq.XDocument(PostWebRequest(sDemande, SignIn)).CreateReader())

        Return oResult
    End Function

    ''' <summary>
    ''' Posts sCommand as UTF-8 XML and returns the parsed reply. On any exception it returns an
    ''' element named ID with one Status child starting with FAIL, so callers always get XML back.
    ''' </summary>
    Private Function PostWebRequest(ByVal sCommand As String, ByVal SignIn As Boolean) As XElement
        Dim Response As XElement = New XElement("ID")


        ' ServicePointManager.SecurityProtocol is process-wide. TLS 1.1 and 1.2 are added to the
        ' current flags for this call, and the previous value is restored on both the success path
        ' and the error path; the change also applies to any other request made meanwhile.
        Dim prevTLS As SecurityProtocolType = ServicePointManager.SecurityProtocol
        Try

            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls11 Or SecurityProtocolType.Tls12 Or prevTLS

            ' get a reference to the current (POST) Web Request
            Dim oWebRequest As HttpWebRequest
            ' Sign-in goes to the login URL with no Accept or Authorization header. Every other
            ' post uses the send URL and the bearer token from Connect.
            If SignIn Then
                oWebRequest = CType(HttpWebRequest.Create(m_MessageWebServiceURLSignIn), HttpWebRequest)
            Else
                oWebRequest = CType(HttpWebRequest.Create(m_MessageWebServiceURLSend), HttpWebRequest)
            End If
            oWebRequest.ContentType = "application/XML"
            oWebRequest.Method = "POST"
            If Not SignIn Then
                oWebRequest.Accept = "application/XML"
                oWebRequest.Headers("Authorization") = "Bearer " & m_Token
            End If

            ' Create a UTF-8 encoding object
            Dim oEncoding As New UTF8Encoding()

            ' Convert the command to an array of bytes
            Dim oData() As Byte = oEncoding.GetBytes(sCommand)

            ' determine the size of the data passed in the command, set the request's Content Length 
            oWebRequest.ContentLength = oData.Length

            ' get the request stream and load the byte data for transmission
            Dim oRs As Stream = oWebRequest.GetRequestStream()
            ' The bytes come from UTF8Encoding, matching the declared XML encoding.
            ' ContentLength was set from this same byte array.
            oRs.Write(oData, 0, oData.Length)
            oRs.Close()

            Dim output As String
            ' A non-success HTTP status makes GetResponse throw a WebException, which lands in the
            ' Catch below instead of being parsed.
            Using response2 As HttpWebResponse = CType(oWebRequest.GetResponse(), HttpWebResponse)
                Using reader As New StreamReader(response2.GetResponseStream())
                    output = reader.ReadToEnd()
                End Using
            End Using

            ' The body must be XML. A reply that is not XML makes Parse throw and is handled like
            ' any other error, including the message box.
            Response = XElement.Parse(output)

            ServicePointManager.SecurityProtocol = prevTLS
            Return Response
        Catch ex As Exception
            ' A timeout is recognised only by words in the exception text, in French or English.
            ' It becomes a FAIL Status on the reply. Any other error shows a message box, and also
            ' becomes a FAIL Status on the reply.
            If ex.ToString.ToLower().Contains("délai d'attente") Or ex.ToString.ToLower().Contains("expir") Or ex.ToString.ToLower().Contains("timed out") Then
                Response.Add(New XElement("Status", "FAIL: erreur trouvé: " & ex.ToString))
            Else
                ' MsgBox is modal, so a failure that is not a timeout blocks the calling thread
                ' until the user closes the box.
                MsgBox("Error: " & ex.ToString)
                Response.Add(New XElement("Status", "FAIL: " & ex.Message))
            End If
            ServicePointManager.SecurityProtocol = prevTLS
            Return Response
        End Try

    End Function


#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' The class holds nothing to release, so only the flag is set; later calls change nothing.
        If Not Me.disposedValue Then
            If disposing Then
            End If

        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
