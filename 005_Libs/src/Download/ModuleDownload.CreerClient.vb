' Creates a client row for a client file (fiche) from the records of a downloaded transaction,
' then attaches the client's email and phone numbers. CreerClient reads name, address, phone and
' employment records from cDownload, builds one INSERT for the Clients table, runs it in the same
' batch as SELECT LAST_INSERT_ID(), and hands the new key to addUnEMailClient and, when a
' PhoneNumber table exists in the current database, to PhoneSaveAll. In that case phones are kept
' as PhoneNumber rows instead of the three phone columns of Clients. PhoneSaveAll picks each
' number's type and which one is main, and PhoneSaveOne inserts or reactivates one number.
Imports Evroren.Wsdl10.EvrorenWS
Imports Libs.Compte
Imports Libs.Dossier
Imports MySql.Data.MySqlClient
Imports BelmeRen
Imports DGV
Imports BelmeRen.cForm
Imports System.Runtime.Serialization.Formatters.Binary
Imports Libs.EmailClass
Imports Libs.eReminderDefinition
Imports Libs.employe

Namespace Download
    Partial Public Module ModuleDownload

        ''' <summary>
        ''' Returns the new PKClient. userOuvert only supplies CodeLangueCourrante, which picks the
        ''' language of the occupation and employer descriptions.
        ''' </summary>
        Private Function CreerClient(ByVal NumFiche As Int64, ByRef trans As cDownload, ByRef userOuvert As cEmployee) As Int64
            Dim employerNom As String
            Dim ld_5VELVOVO As cDownload.ld_5VELVOVO
            Dim OccupationDesc As String
            ' The 5BIS record gives the name, 9BIS the address and base phones; 5VELVOVO may be
            ' Nothing and is checked before use.
            Dim ld_5Bis As cDownload.ld_5BIS = trans.Get_5BIS
            Dim ld_9bis As cDownload.ld_9BIS = trans.Get_9BIS
            ld_5VELVOVO = trans.Get_5VELVOVO()
            Dim TextePDF As String
            Dim codeSalu As String
            Dim statut As String
            Dim NomSalut As String
            Dim nom As String
            Dim prenom As String
            Dim permisConduire As String
            Dim dateNaissance As Date

            '****IDENTIFICATION******************************************
            Dim TypeClient As Int64
            TypeClient = 1 'Individu
            ' The first client of a fiche gets 1; once a row with FKRelIndividu=1 exists for this
            ' fiche, the next one gets 2. This value is written to the FKRelIndividu column, not
            ' to TypeClient.
            If mEvroren.G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM Clients WHERE FKRelIndividu=1 AND FKFicheClient=" & NumFiche & ";", 0) > 0 Then
                TypeClient = 2 'Contact
            End If

            ' Inserted, unescaped, into the TypeClient column.
            Dim codeRH As String = "Personnel"

            '******GET GENERAL INFORMATION********************************
            '   Salutation and Status
            'SALUT
            DebugMsgBox("Mettre une salutation par defaut selon la bd et non hardcoder", MsgBoxStyle.OkOnly, Nothing)
            ' These defaults and statut are spliced into the SQL without SqlText, so they must not
            ' contain quotes.
            codeSalu = "-" 'Par défaut
            'STAT
            DebugMsgBox("Mettre un statut client par defaut selon la bd et non hardcoder", MsgBoxStyle.OkOnly, Nothing)
            statut = "-" 'Par défaut
            NomSalut = String.Empty

            ' Nom
            nom = ld_5Bis.INAME.Nom.Trim
            ' Prenom
            prenom = ld_5Bis.INAME.Prenom.Trim

            ' Telephones fax etc...
            Dim faxValue As String
            ' FAX, PHONE_1 and PHONE from 9BIS seed the three values that end up in TelCell,
            ' TelTrav and Telephone respectively.
            faxValue = ExtractPhone(ld_9bis.FAX.ValueSans)

            Dim telephonePager As String

            telephonePager = ExtractPhone(ld_9bis.PHONE_1.ValueSans)
            Dim telephoneMaison As String

            telephoneMaison = ExtractPhone(ld_9bis.PHONE.ValueSans)

            Dim ville As String
            Dim phone As cDownload.ld_6COM
            Try
                For Each phone In trans.Get_6COMs
                    ' Blank 6COM numbers are skipped. A non-blank COMN2 is appended as " #" plus
                    ' the extension, so an extension "12" gives the extracted number followed by "
                    ' #12". Codes 02 and 04 both go to faxValue; 06 and any other code are left
                    ' out here, though PhoneSaveAll still stores them.
                    If phone.COMNR.ValueSans.Trim() <> String.Empty Then
                        If phone.CHNCD.ValueSans.Trim() = "02" Then
                            faxValue = AddNewPhone(faxValue, ExtractPhone(phone.COMNR.ValueSans.Trim()) & IIf(phone.COMN2.ValueSans.Trim() <> "", " #" & phone.COMN2.ValueSans.Trim(), ""), 24)
                        ElseIf phone.CHNCD.ValueSans.Trim() = "03" Then
                            telephoneMaison = AddNewPhone(telephoneMaison, ExtractPhone(phone.COMNR.ValueSans.Trim()) & IIf(phone.COMN2.ValueSans.Trim() <> "", " #" & phone.COMN2.ValueSans.Trim(), ""), 24)
                        ElseIf phone.CHNCD.ValueSans.Trim() = "04" Then
                            faxValue = AddNewPhone(faxValue, ExtractPhone(phone.COMNR.ValueSans.Trim()) & IIf(phone.COMN2.ValueSans.Trim() <> "", " #" & phone.COMN2.ValueSans.Trim(), ""), 24)
                        ElseIf phone.CHNCD.ValueSans.Trim() = "08" Then
                            telephonePager = AddNewPhone(telephonePager, ExtractPhone(phone.COMNR.ValueSans.Trim()) & IIf(phone.COMN2.ValueSans.Trim() <> "", " #" & phone.COMN2.ValueSans.Trim(), ""), 24)
                        End If
                    End If
                Next
            Catch ex As Exception
            End Try

            ' These defaults are what gets inserted when the matching data is absent; TextePDF is
            ' written to the Sexe column.
            TextePDF = " "
            permisConduire = ""
            dateNaissance = DateNull
            OccupationDesc = ""
            employerNom = ""

            ' Occupation, birth date and employer come only from the 5VELVOVO record. Without it they
            ' stay empty, and the birth date stays DateNull.
            If Not ld_5VELVOVO Is Nothing Then
                ' The profession text comes from GetProfessionDesc with the EMPCD code, in the
                ' user's current language.
                OccupationDesc = GetProfessionDesc(ld_5VELVOVO.EMPCD.ValueSans.Trim(), userOuvert.CodeLangueCourrante)
                ' A BIRDT field without data leaves dateNaissance at DateNull.
                If ld_5VELVOVO.BIRDT.AvecData Then dateNaissance = ld_5VELVOVO.BIRDT.Value
                '******* LIRE L'OCCUPATION********************

                '********** employeur ***************************
                employerNom = mEvroren.G_DBConnection.GetDataScalar("SELECT Desc" & userOuvert.CodeLangueCourrante & " FROM EvrorenPublic.CodeCSIO WHERE Groupe='EMPL' AND CODE='" & SqlText(ld_5VELVOVO.EMPL.ValueSans.Trim()) & "';", "---")
            End If

            ' Both address lines are joined with no separator before trimming; noApp is never
            ' filled.
            Dim nomRue As String = (ld_9bis.ADLN1.ValueSans & ld_9bis.ADLN2.ValueSans).Trim
            Dim noApp As String = ""
            '********** ADDRESSE ******************************************

            ' Ville
            ville = ld_9bis.CITY.ValueSans.Trim
            ' Zip Code
            Dim postal_code As String = ld_9bis.POSCD.ValueFormatterSans.Trim

            Dim province As String = ld_9bis.PROV.ValueSans
            ' Both the PQ and QC abbreviations are stored as QUÉBEC; any other province code is
            ' stored untrimmed as received.
            If province = "PQ" Or province = "QC" Then
                province = "QUÉBEC"
            End If
            ' The client inherits the fiche's category; 0 is passed as the fallback value.
            Dim categorieClient As Long = mEvroren.G_DBConnection.GetDataScalar("SELECT FKCategorie FROM FicheClient WHERE PKFicheClient=" & NumFiche & ";", 0)
            Dim courriel As String = ""
            Dim antecedents As String = "N/A"
            Dim antecedentsNote As String = ""
            Dim contrat As String = "N/A"
            Dim contratNote As String = ""
            Dim annule As String = "N/A"
            Dim annuleNote As String = ""
            Dim Consentement As String = "N/A"
            Dim ConsentementNote As String = ""
            Dim attDe As String = String.Empty

            Dim insertClientScript As String = "INSERT INTO `Clients` " _
                                            & "(`PKClient`, `FKFicheClient`, `FKRelIndividu`, `FKCategorie`, `TypeClient`, `CodeSalut`, `CodeStatut`, `NomSalut`, `Nom`, `Prenom`, `TelCell`, " _
                                            & "`TelTrav`, `Telephone`, `Sexe`, `PermisConduire`, `DateNaissance`, `Occupation`, `Employeur`, `Adresse`, `Rue`, `App`, " _
                                            & "`Ville`, `CodePostal`, `Province`, `Pays`, `Courriel`, `Antecedents`, `AntecedentsNote`, `Contrat`, `ContratNote`, `Annule`, " _
                                            & "`AnnuleNote`, `Consentement`, `ConsentementNote`, `AttDe`, `UpdateDate`)" _
                                            & "VALUES(NULL, " _
                                            & NumFiche & ", " _
                                            & TypeClient & ", " _
                                            & categorieClient & ", " _
                                            & "'" & codeRH & "', " _
                                            & "'" & codeSalu & "', " _
                                            & "'" & statut & "', " _
                                            & "'" & SqlText(NomSalut) & "', " _
                                            & "'" & SqlText(nom) & "', " _
                                            & "'" & SqlText(prenom) & "', " _
                                            & "'" & SqlText(faxValue) & "', " _
                                            & "'" & SqlText(telephonePager) & "', " _
                                            & "'" & SqlText(telephoneMaison) & "', " _
                                            & "'" & SqlText(TextePDF) & "', " _
                                            & "'" & SqlText(permisConduire) & "', " _
                                            & "'" & dateNaissance.Year & "-" & dateNaissance.Month & "-" & dateNaissance.Day & "', " _
                                            & "'" & SqlText(OccupationDesc) & "', " _
                                            & "'" & SqlText(employerNom) & "', " _
                                            & "'', " _
                                            & "'" & SqlText(nomRue) & "', " _
                                            & "'" & SqlText(noApp) & "', " _
                                            & "'" & SqlText(ville) & "', " _
                                            & "'" & SqlText(postal_code) & "', " _
                                            & "'" & SqlText(province) & "', " _
                                            & "'', " _
                                            & "'" & SqlText(courriel) & "', " _
                                            & "'" & SqlText(antecedents) & "', " _
                                            & "'" & SqlText(antecedentsNote) & "', " _
                                            & "'" & SqlText(contrat) & "', " _
                                            & "'" & SqlText(contratNote) & "', " _
                                            & "'" & SqlText(annule) & "', " _
                                            & "'" & SqlText(annuleNote) & "', " _
                                            & "'" & SqlText(Consentement) & "', " _
                                            & "'" & SqlText(ConsentementNote) & "', " _
                                            & "'" & SqlText(attDe) & "', NOW());"
            ' With a PhoneNumber table present, TelCell, TelTrav and Telephone are dropped from
            ' the insert, because PhoneSaveAll stores the numbers afterwards.
            If mEvroren.G_DBConnection.TableExist("PhoneNumber", "DATABASE()") Then
                insertClientScript = "INSERT INTO `Clients` " _
                                    & "(`PKClient`, `FKFicheClient`, `FKRelIndividu`, `FKCategorie`, `TypeClient`, `CodeSalut`, `CodeStatut`, `NomSalut`, `Nom`, `Prenom`, " _
                                    & "`Sexe`, `PermisConduire`, `DateNaissance`, `Occupation`, `Employeur`, `Adresse`, `Rue`, `App`, `Ville`, `CodePostal`, " _
                                    & "`Province`, `Pays`, `Courriel`, `Antecedents`, `AntecedentsNote`, `Contrat`, `ContratNote`, `Annule`, `AnnuleNote`, `Consentement`, " _
                                    & "`ConsentementNote`, `AttDe`, `UpdateDate`)" _
                                    & "VALUES(NULL, " _
                                    & NumFiche & ", " _
                                    & TypeClient & ", " _
                                    & categorieClient & ", " _
                                    & "'" & codeRH & "', " _
                                    & "'" & codeSalu & "', " _
                                    & "'" & statut & "', " _
                                    & "'" & SqlText(NomSalut) & "', " _
                                    & "'" & SqlText(nom) & "', " _
                                    & "'" & SqlText(prenom) & "', " _
                                    & "'" & SqlText(TextePDF) & "', " _
                                    & "'" & SqlText(permisConduire) & "', " _
                                    & "'" & dateNaissance.Year & "-" & dateNaissance.Month & "-" & dateNaissance.Day & "', " _
                                    & "'" & SqlText(OccupationDesc) & "', " _
                                    & "'" & SqlText(employerNom) & "', " _
                                    & "'', " _
                                    & "'" & SqlText(nomRue) & "', " _
                                    & "'" & SqlText(noApp) & "', " _
                                    & "'" & SqlText(ville) & "', " _
                                    & "'" & SqlText(postal_code) & "', " _
                                    & "'" & SqlText(province) & "', " _
                                    & "'', " _
                                    & "'" & SqlText(courriel) & "', " _
                                    & "'" & SqlText(antecedents) & "', " _
                                    & "'" & SqlText(antecedentsNote) & "', " _
                                    & "'" & SqlText(contrat) & "', " _
                                    & "'" & SqlText(contratNote) & "', " _
                                    & "'" & SqlText(annule) & "', " _
                                    & "'" & SqlText(annuleNote) & "', " _
                                    & "'" & SqlText(Consentement) & "', " _
                                    & "'" & SqlText(ConsentementNote) & "', " _
                                    & "'" & SqlText(attDe) & "', NOW());"
            End If

            ' The INSERT and SELECT LAST_INSERT_ID() run as one batch so the key read back is the
            ' one just created. Email and phones are saved only after this, since both need
            ' NoClient.
            Dim NoClient As Long = mEvroren.G_DBConnection.GetDataScalar(insertClientScript & "SELECT LAST_INSERT_ID();")
            addUnEMailClient(trans, NoClient)

            ' Same test as above, so phones are saved in exactly one place: the Clients columns or
            ' the PhoneNumber table.
            If mEvroren.G_DBConnection.TableExist("PhoneNumber", "DATABASE()") Then
                PhoneSaveAll(trans, NoClient)
            End If
            Return NoClient
        End Function

        ''' <summary>
        ''' Stores every phone of the transaction as PhoneNumber rows for NoClient. The 9BIS numbers
        ''' are saved first in a fixed order (PHONE as type 1, PHONE_1 as type 3, FAX as type 2),
        ''' then each 6COM record.
        ''' </summary>
        Private Sub PhoneSaveAll(trans As cDownload, NoClient As Integer)
            ' Only the first non-blank number is offered as main. If PHONE is blank and PHONE_1 is
            ' set, PHONE_1 becomes main. main turns False even when PhoneSaveOne finds the number
            ' already stored and inserts nothing.
            Dim main As Boolean = True
            Dim Poste As String = ExtractPhone(trans.Get_9BIS.PHONE.ValueSans)
            If Poste.Trim <> String.Empty Then
                PhoneSaveOne(Poste.NumberOnly, NoClient, 1, main, "")
                main = False
            End If
            Poste = ExtractPhone(trans.Get_9BIS.PHONE_1.ValueSans)
            If Poste.Trim <> String.Empty Then
                PhoneSaveOne(Poste.NumberOnly, NoClient, 3, main, "")
                main = False
            End If
            Poste = ExtractPhone(trans.Get_9BIS.FAX.ValueSans)
            If Poste.Trim <> String.Empty Then
                PhoneSaveOne(Poste.NumberOnly, NoClient, 2, main, "")
                main = False
            End If
            ' Only the 6COM loop is guarded; an error in the 9BIS part above reaches the caller.
            Try
                For Each phone As cDownload.ld_6COM In trans.Get_6COMs
                    If phone.COMNR.ValueSans.Trim() <> String.Empty Then
                        ' CHNCD maps 02 to 2, 03 to 1, 04 to 4, 06 to 5 and 08 to 3; any other
                        ' code keeps type 1.
                        Dim typeComm As Integer = 1
                        If phone.CHNCD.ValueSans.Trim() = "02" Then 'Fax
                            typeComm = 2
                        ElseIf phone.CHNCD.ValueSans.Trim() = "03" Then 'Home
                            typeComm = 1
                        ElseIf phone.CHNCD.ValueSans.Trim() = "04" Then 'Cell
                            typeComm = 4
                        ElseIf phone.CHNCD.ValueSans.Trim() = "06" Then
                            typeComm = 5
                        ElseIf phone.CHNCD.ValueSans.Trim() = "08" Then 'Pager
                            typeComm = 3
                        End If

                        ' The extension is cut to its first 10 characters.
                        PhoneSaveOne(CStr(ExtractPhone(phone.COMNR.ValueSans.Trim())).NumberOnly, NoClient, typeComm, main, Left(phone.COMN2.ValueSans.Trim(), 10))
                        main = False
                    End If
                Next
            Catch ex As Exception
                ' An error stops the remaining 6COM numbers but is only recorded as a warning on
                ' the transaction, so client creation still completes.
                trans.AjoutWarning = "Erreur lors de l'enregistrement des téléphones: " & ex.Message
            End Try
        End Sub

        ''' <summary>
        ''' Returns the value escaped by MySqlHelper.EscapeString for use inside a single-quoted SQL
        ''' literal; Nothing becomes an empty string.
        ''' </summary>
        Private Function SqlText(ByVal value As String) As String
            If value Is Nothing Then Return String.Empty
            Return MySqlHelper.EscapeString(value)
        End Function

        ''' <summary>
        ''' Ensures one PhoneNumber row for this client and number. A new number is inserted; a
        ''' number whose rows are all inactive has its first row reactivated; a number with an
        ''' active row is left as is.
        ''' </summary>
        Private Sub PhoneSaveOne(NoTel As String, noClient As Integer, Type As Integer, Main As Boolean, Extention As String)
            NoTel = NoTel.NumberOnly
            ' The lookup uses the NumberOnly form, the same form that is stored in Number, so a
            ' number seen twice matches its earlier row.
            Dim PhoneDataTable As DataTable = mEvroren.G_DBConnection.GetDataTable("SELECT * FROM PhoneNumber WHERE FKClient=" & noClient.ToString & " AND `Number` = '" & SqlText(NoTel) & "';", False)
            Try
                If Not PhoneDataTable Is Nothing AndAlso PhoneDataTable.Rows.Count > 0 Then
                    Dim allPhone As Boolean = False
                    For Each row As DataRow In PhoneDataTable.Rows
                        ' One row with Actif other than 0 is enough to leave the number untouched.
                        If row("Actif") <> 0 Then
                            allPhone = True
                        End If
                    Next
                    If allPhone = False Then
                        ' Reactivation keeps the existing row's type, main flag and extension; the
                        ' values passed in are not applied.
                        mEvroren.G_DBConnection.ExecuteNonQueryDistant("UPDATE PhoneNumber SET Actif = 1 WHERE `PKPhoneNumber` = " & PhoneDataTable.Rows(0)("PKPhoneNumber") & ";")
                        Exit Sub
                    End If
                Else
                    ' Also reached when GetDataTable returns Nothing. NumberFormated is derived
                    ' from the same NumberOnly value stored in Number.
                    Dim NewPhoneBind As New Dictionary(Of String, Object)
                    NewPhoneBind.Add("Number", NoTel)
                    NewPhoneBind.Add("NumberFormated", NoTel.FormatedPhoneNumber)
                    NewPhoneBind.Add("FKPhoneNumberType", Type)
                    NewPhoneBind.Add("Main", Main)
                    NewPhoneBind.Add("Poste", Extention)
                    NewPhoneBind.Add("FKClient", noClient.ToString)
                    mEvroren.G_DBConnection.Insert("PhoneNumber", NewPhoneBind)
                End If
            Finally
                ' Runs on every path, including the early Exit Sub after reactivation.
                If Not PhoneDataTable Is Nothing Then
                    PhoneDataTable.Dispose()
                End If
            End Try

        End Sub

    End Module
End Namespace
