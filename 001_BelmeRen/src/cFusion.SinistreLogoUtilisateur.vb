' Builds dictionaries that map placeholder tokens such as @PRODUCTEUR@ to values read from the
' database and the current employee, then substitutes them into a DOCX stream or into RTF/FODT
' text. Each public merge first collects the base fields, then adds user, producer and
' module-responsible fields, and finally runs the replacements. Progress goes to the caller's
' g_FunctionStocker delegate as an ArrayList: a single status string, then {counter, total}, and
' finally {counter, total, True} when the merge is done. Every helper writes into one shared
' dictionary with Add, so two helpers adding the same key raise an ArgumentException.
Imports System.IO
Imports BelmeRen.DocumentFormat.OpenXml
Imports Renci.SshNet
Imports FonctionCSharp


Partial Public Class cFusion


    ''' <summary>
    ''' Convenience overload that passes Nothing for the vehicles, locations, creditors and checked
    ''' items and forwards everything else unchanged.
    ''' </summary>
    Public Shared Sub FusionDocx(ByRef docStream As Stream,
                           FKFicheClient As Integer, FKPolice As List(Of Integer), Sequence As Integer, NoCond As Integer,
                           CodeLang As String, ByRef user As cEmployee,
                           TypeFusion As e_FusionType,
                           CalledFunction As g_FunctionStocker, ByRef Champ As String, IsVie As Boolean)
        FusionDocx(docStream, FKFicheClient, FKPolice, Sequence, NoCond, CodeLang, user, TypeFusion, Nothing, Nothing, Nothing, Nothing, CalledFunction, Champ, IsVie)
    End Sub
    ''' <summary>
    ''' Client/policy merge. Fields are gathered in a fixed order: GetChampFusion, user, producer,
    ''' module responsible, then today's date tokens. After that the text replacement runs, followed
    ''' by the signature and logo images. All steps report against one shared counter and total.
    ''' </summary>
    Public Shared Sub FusionDocx(ByRef docStream As Stream,
                          FKFicheClient As Integer, FKPolice As List(Of Integer), Sequence As Integer, NoCond As Integer,
                          CodeLang As String, ByRef user As cEmployee,
                          TypeFusion As e_FusionType, Vehs As cEvrorenDataTable, Emplacement As cEvrorenDataTable, Creancier As cEvrorenDataSet, CheckedItems As CheckedListBox.CheckedItemCollection,
                          CalledFunction As g_FunctionStocker, ByRef Champ As String, IsVie As Boolean)
        Dim UpdateFun As g_FunctionStocker = CalledFunction
        UpdateFun(New ArrayList From {"Preparing Merge"})
        ' DoEvents lets the UI repaint between these synchronous steps so the progress message
        ' shown by the delegate becomes visible.
        Application.DoEvents()
        ' The returned dictionary is the base that the helpers below append to. None of the keys
        ' they add may already be in it, since Add throws on duplicates.
        Dim FusionedData As Dictionary(Of String, String) = GetChampFusion(FKFicheClient, FKPolice, Sequence, NoCond, CodeLang, TypeFusion, Vehs, Emplacement, Creancier, CheckedItems, user, Champ, IsVie)
        Dim i As Integer = 0
        UpdateFun(New ArrayList From {"Lodaing Template file"})
        Application.DoEvents()


        'utilisateur
        GetUtilisateurFusionData(FusionedData, user)

        'Printer Producer info
        GetProducteurFusionData(FusionedData, FKFicheClient, FKPolice(0))

        'Primer Module Producer
        GetModuleResponsableFusionData(FusionedData, FKFicheClient)

        ' In a .NET custom format each slash is replaced by the current culture's date separator,
        ' so this token follows the machine culture rather than always using slashes.
        FusionedData.Add("@DATEDUJOUR@", Now.ToString("yyyy/MM/dd"))
        FusionedData.Add("@DATEDUJOURFR@", BelmeRen.G_DBConnection.GetDateFR)
        FusionedData.Add("@DATEDUJOUREN@", BelmeRen.G_DBConnection.GetDateEN)
        ' Date text is built by the database from its own NOW(): day, month text, year. The next
        ' token calls MoisTexte with 1 instead of 0 and orders it month, day, year.
        FusionedData.Add("@DATEDUJOURF@", BelmeRen.G_DBConnection.GetDataScalar("SELECT CONCAT(DATE_FORMAT(NOW(),'%d'),' ',`MoisTexte`(NOW(),0),' ',DATE_FORMAT(NOW(), '%Y'))").ToString)
        FusionedData.Add("@DATEDUJOURA@", BelmeRen.G_DBConnection.GetDataScalar("SELECT CONCAT(`MoisTexte`(NOW(),1),' ',DATE_FORMAT(NOW(),'%d'),', ',DATE_FORMAT(NOW(), '%Y'))").ToString)

        Dim NumberOfElement As Integer = FusionedData.Count
        ' The two extra units count the signature and logo image replacements, so the bar reaches
        ' the total only after both images are handled.
        NumberOfElement += 2 ' signature + logo

        UpdateFun(New ArrayList From {i, NumberOfElement})
        Application.DoEvents()


        FusionDocxs.Replace(docStream, FusionedData, CalledFunction, i, NumberOfElement)

        ' The branch (FKSuccursales) of the first policy decides which branch logo is placed in
        ' the document.
        Dim Succursale As Integer = CInt(G_DBConnection.GetDataScalarNumeric($"SELECT FKSuccursales FROM Polices WHERE FKFicheClient = {FKFicheClient} AND PoliceNum = {FKPolice(0)}", 0))

        ' The signature is done before the logo. Both receive the same counter and total that the
        ' text replacement used.
        FusionDocxs.ReplaceImageSignature(docStream, user.GetSignaturePath(), CalledFunction, i, NumberOfElement)
        ' GetLogoPath writes the logo to a new temporary PNG and returns its path. It returns an
        ' empty string when the branch has no Facture logo.
        FusionDocxs.ReplaceImageLogo(docStream, GetLogoPath(Succursale), CalledFunction, i, NumberOfElement)

        UpdateFun(New ArrayList From {i, NumberOfElement, True}) ' True for done
        Application.DoEvents()

    End Sub


    ''' <summary>
    ''' Claim merge into a DOCX. It uses the claim row instead of client and policy keys, adds no
    ''' date tokens and replaces no images, so the total is just the dictionary size.
    ''' </summary>
    Public Shared Sub FusionDocxSinistre(ByRef docStream As Stream, rowSinistre As DataRowView, CodeLang As String, ByRef user As cEmployee, TypeFusion As e_FusionType, CalledFunction As g_FunctionStocker, ByRef Champ As String)
        Dim UpdateFun As g_FunctionStocker = CalledFunction
        UpdateFun(New ArrayList From {"Preparing Merge"})
        Application.DoEvents()
        Dim FusionedData As New Dictionary(Of String, String)
        ' GetChampFusionSinistre fills the dictionary created above instead of returning a new
        ' one.
        GetChampFusionSinistre(rowSinistre, CodeLang, TypeFusion, user, Champ, FusionedData)
        Dim i As Integer = 0
        UpdateFun(New ArrayList From {"Lodaing Template file"})
        Application.DoEvents()

        'utilisateur
        GetUtilisateurFusionData(FusionedData, user)
        ' A blank or non-numeric NoPolice passes 0 as the policy. GetProducteurFusionData then
        ' falls back to the employee assigned to the client file.
        If IsNumeric(rowSinistre.Item("NoPolice")) Then
            'Printer Producer info
            GetProducteurFusionData(FusionedData, rowSinistre.Item("FKFicheClient"), rowSinistre.Item("NoPolice"))
        Else
            GetProducteurFusionData(FusionedData, rowSinistre.Item("FKFicheClient"), 0)
        End If
        'Primer Module Producer
        GetModuleResponsableFusionData(FusionedData, rowSinistre.Item("FKFicheClient"))

        UpdateFun(New ArrayList From {i, FusionedData.Count})
        Application.DoEvents()

        Dim NumberOfElement As Integer = FusionedData.Count

        FusionDocxs.Replace(docStream, FusionedData, CalledFunction, i, NumberOfElement)

        UpdateFun(New ArrayList From {i, FusionedData.Count, True}) ' True for done
        Application.DoEvents()

    End Sub

    ''' <summary>
    ''' Claim merge into text held in a string. Each token is replaced with String.Replace, and when
    ''' IsFODT is set the value is first escaped through FusionEscape("FODT").
    ''' </summary>
    Public Shared Sub FusionRTFSinistre(ByRef RTFDoc As String, rowSinistre As DataRowView, CodeLang As String, ByRef user As cEmployee, TypeFusion As e_FusionType, CalledFunction As g_FunctionStocker, ByRef IsFODT As Boolean, ByRef Champ As String)
        Dim UpdateFun As g_FunctionStocker = CalledFunction
        UpdateFun(New ArrayList From {"Preparing Merge"})
        Application.DoEvents()
        Dim FusionedData As New Dictionary(Of String, String)
        GetChampFusionSinistre(rowSinistre, CodeLang, TypeFusion, user, Champ, FusionedData)
        Dim i As Integer = 0
        UpdateFun(New ArrayList From {"Lodaing Template file"})
        Application.DoEvents()

        'utilisateur
        GetUtilisateurFusionData(FusionedData, user)

        If IsNumeric(rowSinistre.Item("NoPolice")) Then
            'Printer Producer info
            GetProducteurFusionData(FusionedData, rowSinistre.Item("FKFicheClient"), rowSinistre.Item("NoPolice"))
        Else
            GetProducteurFusionData(FusionedData, rowSinistre.Item("FKFicheClient"), 0)
        End If
        'Primer Module Producer
        GetModuleResponsableFusionData(FusionedData, rowSinistre.Item("FKFicheClient"))

        UpdateFun(New ArrayList From {i, FusionedData.Count})
        Application.DoEvents()

        ' Replacements run one after another in dictionary order. If an inserted value contains
        ' the text of a token handled later, that text is replaced too; for example, a value
        ' containing "@Hre@" would become the time.
        For Each item As KeyValuePair(Of String, String) In FusionedData
            If IsFODT Then
                RTFDoc = RTFDoc.Replace(item.Key, item.Value.FusionEscape("FODT"))
            Else
                RTFDoc = RTFDoc.Replace(item.Key, item.Value)
            End If
            ' The counter goes up once per token, so the final count equals FusionedData.Count.
            i += 1
            UpdateFun(New ArrayList From {i, FusionedData.Count})
            Application.DoEvents()
        Next

        UpdateFun(New ArrayList From {i, FusionedData.Count, True}) ' True for done
        Application.DoEvents()

    End Sub

    ''' <summary>
    ''' Reads the claim field list for TableName 'Fusion-Sin' and fills the dictionary with values
    ''' from the first row returned by SP_V_DetailsSinistre for this claim. Champ is a
    ''' comma-separated list placed verbatim inside IN(...); when it is blank, Where stays Nothing,
    ''' which VB concatenates as an empty string, so every Fusion-Sin field is loaded.
    ''' </summary>
    Private Shared Sub GetChampFusionSinistre(rowSinistre As DataRowView, CodeLang As String, TypeFusion As e_FusionType, User As cEmployee, ByRef Champ As String, ByRef FusionedData As Dictionary(Of String, String))
        Dim dtDetails As DataTable
        Dim row As DataRow

        Dim Where As String

        If Champ.Trim <> "" Then
            Where = "AND ChampName IN (" & Champ & ")"
        End If

        ' Each ColumnDisplayName row pairs a token (ChampName) with a result-column name held in
        ' the column named "Display_" plus CodeLang. For example, a CodeLang of FR reads
        ' Display_FR.
        Dim dtCds As DataTable = G_DBConnection.GetDataTable("SELECT * FROM EvrorenPublic.ColumnDisplayName WHERE TableName = 'Fusion-Sin' " & Where, False)
        Dim Params As New Dictionary(Of String, Object)
        ' The stored procedure receives its WHERE, ORDER, column and GROUP clauses as text
        ' parameters; only the claim key filter is set.
        Params.Add("pWhere", " WHERE PKSinistre = " & rowSinistre("PKSinistre").ToString)
        Params.Add("pOrder", "")
        Params.Add("pChamps", "")
        Params.Add("pGroup", "")
        dtDetails = G_DBConnection.GetDataTableFromStoredProcedure("SP_V_DetailsSinistre", Params)

        For Each row In dtCds.Rows
            ' Tokens whose display column is absent from the procedure result are skipped and stay
            ' unchanged in the document. The lookup reads Rows(0), so an empty result throws as
            ' soon as one column matches.
            If dtDetails.Columns.Contains(row("Display_" & CodeLang).ToString) Then
                FusionedData.Add(row("ChampName").ToString, dtDetails.Rows(0)(row("Display_" & CodeLang).ToString.Trim).ToString)
            End If
        Next

        ' Both date tokens come from DateDlk on the database clock, with 0 and 1 as the second
        ' argument. @Hre@ uses the local clock in 24-hour form.
        FusionedData.Add("@DateOpF@", BelmeRen.G_DBConnection.GetDataScalar("SELECT DateDlk(Now(),0)").ToString)
        FusionedData.Add("@DateOpA@", BelmeRen.G_DBConnection.GetDataScalar("SELECT DateDlk(Now(),1)").ToString)
        FusionedData.Add("@Hre@", Now.ToString("HH:mm"))
        FusionedData.Add("@User@", User.NomComplet.ToString)

        dtCds.Dispose()
        dtDetails.Dispose()

    End Sub


#Region "docx logo image"

    ''' <summary>
    ''' Loads the text as XML and visits every office:binary-data element. An element whose base64
    ''' equals the _LogoPng, _SignaturePng or _FiligrammePng placeholder is swapped for the branch
    ''' logo, the user's signature or, only when FusionFiligramme is set, the branch watermark. The
    ''' counter goes up once per swapped image. Any exception, including text that is not
    ''' well-formed XML, returns the input unchanged.
    ''' </summary>
    Private Shared Function FusionImages(RTFDoc As String, ByRef user As cEmployee, succursalID As Integer, CalledFunction As g_FunctionStocker, ByRef i As Integer, numberOfElement As Integer, FusionFiligramme As Boolean) As String
        Dim xmlDoc As New Xml.XmlDocument
        Try
            Dim signatureString As String
            Dim logoString As String
            xmlDoc.LoadXml(RTFDoc)
            Dim listXml As Xml.XmlNodeList = xmlDoc.GetElementsByTagName("office:binary-data")

            For Each xmlNode As Xml.XmlNode In listXml

                ' Line breaks and spaces are stripped because embedded base64 may be wrapped
                ' across lines, while the placeholders are compared as one unbroken string.
                signatureString = xmlNode.InnerText.Replace(vbLf, String.Empty).Replace(vbCr, String.Empty).Replace(" ", String.Empty)
                logoString = String.Empty
                If signatureString = _LogoPng Then
                    logoString = GetLogo(succursalID, e_LogoType.Facture)
                ElseIf signatureString = _SignaturePng Then
                    logoString = user.GetSignature
                ElseIf signatureString = _FiligrammePng Then
                    If FusionFiligramme Then
                        logoString = GetLogo(succursalID, e_LogoType.CommunicationFiligramme)
                    End If
                End If

                ' An empty replacement, such as a branch with no logo of that type, leaves the
                ' placeholder image in place and does not advance the counter.
                If Not logoString.IsNullOrEmpty Then
                    xmlNode.InnerText = logoString
                    i += 1
                    CalledFunction(New ArrayList From {i, numberOfElement})
                    Application.DoEvents()
                End If
            Next


            ' The document is re-serialised from the DOM, so whitespace and formatting of the
            ' output may differ from the input even when nothing was swapped.
            Return xmlDoc.OuterXml
        Catch ex As Exception
            Return RTFDoc
        End Try
    End Function

    ''' <summary>
    ''' A logo is stored as ordered byte chunks. They are joined in SuccursaleLogoChunkID order and
    ''' returned as one base64 string, with no line breaks so it matches the form compared in
    ''' FusionImages. For example, chunks of 3 and 2 bytes give 5 bytes and an 8-character string.
    ''' The result is empty when the branch has no logo of that type.
    ''' </summary>
    Private Shared Function GetLogo(succursalID As Integer, LogoType As e_LogoType) As String
        Dim result As String = String.Empty
        Dim dtLogo As DataTable = G_DBConnection.GetDataTable("Select SuccursaleLogoID, Name from SuccursaleLogo where LogoType = '" & LogoType.ToString & "' AND SuccursaleID = " & succursalID.ToString, False)
        If dtLogo.Rows.Count > 0 Then
            ' Only the first matching SuccursaleLogo row is used when several exist for the same
            ' branch and type.
            Dim dtChunk As DataTable = G_DBConnection.GetDataTable("Select * FROM  SuccursaleLogoChunk where SuccursaleLogoID = " & Integer.Parse(dtLogo.Rows(0).Item("SuccursaleLogoID").ToString) & " ORDER BY SuccursaleLogoChunkID ", False)
            Dim fileedIMg As Byte() = {}
            For Each row As DataRow In dtChunk.Rows
                fileedIMg = fileedIMg.Concat(CType(row.Item("FileData"), Byte())).ToArray
            Next
            result = Convert.ToBase64String(fileedIMg, Base64FormattingOptions.None)
        End If

        Return result
    End Function

    ''' <summary>
    ''' Rebuilds the branch's Facture logo from its chunks like GetLogo, but writes the bytes to a
    ''' new PNG file and returns that file's path, or an empty string when there is no logo row.
    ''' </summary>
    Private Shared Function GetLogoPath(ByVal succursalID As Integer) As String
        Dim result As String = String.Empty
        Dim dtLogo As DataTable = G_DBConnection.GetDataTable("Select SuccursaleLogoID, Name from SuccursaleLogo where LogoType = '" & e_LogoType.Facture.ToString & "' AND SuccursaleID = " & succursalID.ToString, False)
        If dtLogo.Rows.Count > 0 Then
            Dim dtChunk As DataTable = G_DBConnection.GetDataTable("Select * FROM  SuccursaleLogoChunk where SuccursaleLogoID = " & Integer.Parse(dtLogo.Rows(0).Item("SuccursaleLogoID").ToString) & " ORDER BY SuccursaleLogoChunkID ", False)
            Dim fileedIMg As Byte() = {}
            For Each row As DataRow In dtChunk.Rows
                fileedIMg = fileedIMg.Concat(CType(row.Item("FileData"), Byte())).ToArray
            Next

            result = GetFileNameUnsed("logo", g_FolderIntermediaireTemp, ".png", False)
            ' FileMode.CreateNew throws IOException if a file already exists at the path, so the
            ' path must come from GetFileNameUnsed for each call.
            Using Stream = New FileStream(result, FileMode.CreateNew)
                Stream.Write(fileedIMg, 0, fileedIMg.Length)
                Stream.Flush()
                Stream.Close()
            End Using
        End If

        Return result
    End Function

#End Region

    Private Shared Sub GetProducteurFusionData(ByRef Data As Dictionary(Of String, String), FKFicheClient As Integer, FKPolice As Integer)
        Dim dt As DataTable
        If FKPolice > 0 And FKFicheClient > 0 Then
            dt = G_DBConnection.GetDataTable($"SELECT Employers.Prenom, Employers.Nom, Employers.EmailFusion, Employers.TitreFusion, Employers.TitreFusionAbrege, Employers.TelBur 
FROM Polices 
JOIN Employers 
  ON Polices.FKEmployer = Employers.PKEmployer 
WHERE PoliceNum = {FKPolice} AND FKFicheClient = {FKFicheClient}", False)
        ElseIf FKFicheClient > 0 Then
            dt = G_DBConnection.GetDataTable($"SELECT Employers.Prenom, Employers.Nom, Employers.EmailFusion, Employers.TitreFusion, Employers.TitreFusionAbrege, Employers.TelBur 
FROM FicheClient 
JOIN Employers 
  ON FicheClient.FKEmploye = Employers.PKEmployer 
WHERE PKFicheClient = {FKFicheClient}", False)
        End If
        ' When no employee is found, the tokens are still added with empty values, so they are
        ' blanked in the document instead of left visible.
        If dt.Rows.Count > 0 Then
            With dt.Rows(0)
                Data.Add("@PRODUCTEUR@", .Item("Prenom").ToString & " " & .Item("Nom").ToString)
                Data.Add("@PRODUCTEUREMAIL@", .Item("EmailFusion").ToString)
                Data.Add("@PRODUCTEURTITRE@", .Item("TitreFusion").ToString)
                Data.Add("@PRODUCTEURTITREABREGE@", .Item("TitreFusionAbrege").ToString)
                Data.Add("@PRODUCTEURTEL@", .Item("TelBur").ToString)
            End With
        Else
            Data.Add("@PRODUCTEUR@", String.Empty)
            Data.Add("@PRODUCTEUREMAIL@", String.Empty)
            Data.Add("@PRODUCTEURTITRE@", String.Empty)
            Data.Add("@PRODUCTEURTITREABREGE@", String.Empty)
            Data.Add("@PRODUCTEURTEL@", String.Empty)
        End If
    End Sub

    Private Shared Sub GetModuleResponsableFusionData(ByRef Data As Dictionary(Of String, String), FKFicheClient As Integer)
        Dim dt As DataTable = G_DBConnection.GetDataTable($"SELECT E.Prenom, E.Nom, E.EmailFusion, E.TitreFusion, E.TitreFusionAbrege, E.TelBur  
FROM FicheClient AS FC 
JOIN Modules AS M 
	ON M.PKModule = FC.FKModule 
JOIN Employers AS E 
  ON SUBSTRING_INDEX(M.FKListResponsable, ',', 1) = E.PKEmployer 
WHERE  FC.PKFicheClient = {FKFicheClient}", False)

        If dt.Rows.Count > 0 Then
            With dt.Rows(0)
                Data.Add("@MODULEPROD@", .Item("Prenom").ToString & " " & .Item("Nom").ToString)
                Data.Add("@MODULEPRODEMAIL@", .Item("EmailFusion").ToString)
                Data.Add("@MODULEPRODTITRE@", .Item("TitreFusion").ToString)
                Data.Add("@MODULEPRODTITREABREGE@", .Item("TitreFusionAbrege").ToString)
                Data.Add("@MODULEPRODTEL@", .Item("TelBur").ToString)
            End With
        Else
            Data.Add("@MODULEPROD@", String.Empty)
            Data.Add("@MODULEPRODEMAIL@", String.Empty)
            Data.Add("@MODULEPRODTITRE@", String.Empty)
            Data.Add("@MODULEPRODTITREABREGE@", String.Empty)
            Data.Add("@MODULEPRODTEL@", String.Empty)
        End If
    End Sub

    Private Shared Sub GetUtilisateurFusionData(ByRef Data As Dictionary(Of String, String), ByRef user As cEmployee)
        Data.Add("@UTILISATEUR@", user.NomComplet)
        Data.Add("@UTILISATEUREMAIL@", user.EmailFusion)
        Data.Add("@UTILISATEURTITRE@", user.TitreFusion)
        Data.Add("@UTILISATEURTITREABREGE@", user.TitreFusionAbrege)
        Data.Add("@UTILISATEURTEL@", user.Telephone)
    End Sub

    ''' <summary>
    ''' Adds commercial-property tokens from the CommProp row matching client, policy and sequence,
    ''' using the field list for TableName 'FusionCommProp'. In the query, flag columns become 'X'
    ''' or an empty string, and amounts such as 1500000 become "1 500 000" because FORMAT adds
    ''' commas that REPLACE turns into spaces.
    ''' </summary>
    Private Shared Sub GetFusionComProp(FKFicheClient As Integer, FKPolice As Integer, Sequence As Integer, CodeLang As String, FusionedData As Dictionary(Of String, String), ByVal Champ As String)
        Dim dtComProp As DataTable
        Dim dtCds As DataTable
        Dim row As DataRow

        Dim Where As String = String.Empty
        If Champ.Trim <> "" Then
            Where = "AND ChampName IN (" & Champ & ")"
        End If

        dtCds = G_DBConnection.GetDataTable("SELECT * FROM EvrorenPublic.ColumnDisplayName WHERE TableName = 'FusionCommProp' " & Where, False)
        dtComProp = G_DBConnection.GetDataTable($"SELECT CP.`NoPolice`,CP.`Cie`,CP.`Polid`,IF(CP.`Nv` = 0,'','X') AS Nvx,IF(CP.`Rn` = 0,'','X') AS Rnx,CP.`Remplace`,CP.`EvrorenRef`,CP.`AssNom`,CP.`Rue`,CP.`App`,CP.`Ville`,CP.`Province`,CP.`CPostal`,CP.`TelR`,CP.`TelT`,CP.`Fax`,CP.`Cellulaire`,CP.`Internet`,CP.`AgtCode`,CP.`AgenceNom` AS SuccNom,CP.`SuccRue`,CP.`SuccVille`,CP.`SuccTelFax`,CP.`SuccWeb`,IF(CP.`FA` = 0,'','X') AS FAx,IF(CP.`FD` = 0,'','X') AS FDx,IF(CP.`PP` = 0,'','X') AS PPX,IF(CP.`CC` = 0,'','X') AS CCx,IF(CP.`CN` = 0,'','X') AS CNx,IF(CP.`AP` = 0,'','X') AS APx,CP.`APDesc`,CP.`DatePrel`,CP.`DateMAJ`,DateDlk(CP.`DateEff`,0) AS `DateEffFR`,DateDlk(CP.`DateEff`,1) AS `DateEffEN`,DateDlk(CP.`DateEch`,0) AS DateEchFR,DateDlk(CP.`DateEch`,1) AS DateEchEN,CP.`Terme`,CP.`OldAssCie`,CP.`OldPolid`,CP.`OldDteEch`,  CP.`DateEffPolice`,CP.`DlDate`,CP.`DlSequence`,CP.`actif`,CP.`DlRmk`,CP.`MajLog`,CP.`DateAssDepuis`,CP.`TextRmk`,CP.`Recette`,IFNULL(CR.`DescFR`,'') AS RepFR,IFNULL(CR.`DescEN`,'') AS RepEN,IFNULL(CSIO.DescFR,'') AS `FormCDPSFFR`,IFNULL(CSIO.DescEN,'') AS `FormCDPSFEN`,CP.`AMF`,CP.`CDPSF`,CP.`NbAnneeAffaire`,CP.`NbAnneeSansSin`,CP.`NbRepresentant`,REPLACE(FORMAT(CP.`LimParSin`,0),',',' ') AS LimParSin,REPLACE(FORMAT(CP.`LimParYear`,0),',',' ') AS LimParYear,REPLACE(FORMAT(CP.`Franchise`,0),',',' ') AS Franchise,CP.`FranchApp`,CP.`Flex`,CP.`Prime`,CP.`PrimeAnnuel`,CP.CoteGCR,
CP.ExploitationDepuis,
CP.ExpAnterieur,
CP.NbEmpTempPlein,
CP.NbEmpTempPartiel,
CP.EmpCouvCSST,
CP.RecetteAnnuel,
CP.PourSousTrait,
CP.PourCanada,
CP.PourUS,
CP.PourEtrange,
CP.PourWeb,
CP.MassSalAnnuel,
CP.RespVentAlcool,
CP.RemarqueRespCivil,
IF(TRIM(IFNULL(CP.AssuAdditionnel,'')) = '','','ASSURÉ ADDITIONNEL:') AS AssAddFR,
IF(TRIM(IFNULL(CP.AssuAdditionnel,'')) = '','','ADDITIONAL INSURED:') AS AssAddEN,
TRIM(IFNULL(CP.AssuAdditionnel,'')) AS AssuAdditionnel,
TRIM(IFNULL(CP.EmployerAdditionnel,'')) AS EmployerAdditionnel,
TRIM(CONCAT(TRIM(IFNULL(Prod.`Prenom`,'')), ' ', TRIM(IFNULL(Prod.`Nom`,'')))) AS NomProd,
IFNULL(CC.Rue,'') AS RueChantier,
IFNULL(CC.Ville,'') AS VilleChantier,
IFNULL(CC.App,'') AS  AppChantier,
IFNULL(CC.Province,'') AS ProvinceChantier,
IFNULL(CC.CodePostal,'') AS CodePostalChantier,
IFNULL(CC.Limite,'') AS LimiteChantier,
IFNULL(CC.Franchise,'') AS FranchiseChantier,
IFNULL(CCT.Display_FR,'') AS ChantierTypeFR,
IFNULL(CCT.Display_EN,'') AS ChantierTypeEN,
IFNULL(CCA.Display_FR,'') AS ChantierAffectationFR,
IFNULL(CCA.Display_EN,'') AS ChantierAffectationEN,
IFNULL(IF(CCM.Fixed, CCM.Display_FR, CC.MaterielText),'') AS ChantierMaterielFR,
IFNULL(IF(CCM.Fixed, CCM.Display_EN, CC.MaterielText),'') AS ChantierMaterielEN
FROM `CommProp` AS CP 
JOIN Employers AS Prod
  ON Prod.`PKEmployer` = CP.`Prod`
LEFT JOIN CommRepresentant AS CR
  ON CR.`PKCommRepresentant` = CP.`FKRepresentant`LEFT JOIN EvrorenPublic.`CodeNonCSIO` AS CSIO
  ON CSIO.Groupe = 'YN'
  AND CSIO.`PkCodeCSIO` = CP.`FKFormCDPSF`
LEFT JOIN CommChantier AS CC
  ON CC.FKFicheClient = CP.FKFicheClient
  AND CC.NoPolice = CP.NoPolice
  AND CC.DlSequence = CP.DlSequence
LEFT JOIN CommChantierChoix AS CCT
  ON CCT.PKCommChantierChoix = CC.FKTypeProj
LEFT JOIN CommChantierChoix AS CCA
  ON CCA.PKCommChantierChoix = CC.FKAffectation
LEFT JOIN CommChantierChoix AS CCM
  ON CCM.PKCommChantierChoix = CC.FKMateriel
WHERE CP.FKFicheClient = {FKFicheClient} AND CP.NoPolice = {FKPolice} AND CP.DlSequence = {Sequence}", False)


        ' Keys already present are left as they are. If no CommProp row matches, every listed
        ' token is added blank so it is cleared in the document.
        If dtComProp.Rows.Count > 0 Then
            For Each row In dtCds.Rows
                If Not FusionedData.ContainsKey(row("ChampName").ToString) Then
                    ' The display name must be a column of the CommProp query; an unknown name
                    ' makes the DataRow indexer throw ArgumentException.
                    FusionedData.Add(row("ChampName").ToString, dtComProp.Rows(0)(row("Display_" & CodeLang).ToString).ToString)
                End If
            Next
        Else
            For Each row In dtCds.Rows
                If Not FusionedData.ContainsKey(row("ChampName").ToString) Then
                    FusionedData.Add(row("ChampName").ToString, "")
                End If
            Next
        End If

        ' These date and time tokens are added without a ContainsKey check, unlike the field
        ' tokens above.
        FusionedData.Add("@DateF@", BelmeRen.G_DBConnection.GetDataScalar("SELECT DateDlk(Now(),0)").ToString)
        FusionedData.Add("@DateA@", BelmeRen.G_DBConnection.GetDataScalar("SELECT DateDlk(Now(),1)").ToString)
        FusionedData.Add("@Hre@", Now.ToString("HH:mm"))

        ' Both tables are disposed only after the last read from them. An exception earlier in the
        ' method skips the disposal.
        dtCds.Dispose()
        dtComProp.Dispose()

    End Sub

End Class
