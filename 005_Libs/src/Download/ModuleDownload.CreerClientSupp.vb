Imports System.Data
Imports System.Data.SqlClient
Imports BelmeRen
Imports BelmeRen.cConnectDatabase
Imports Libs.Activation
Imports Libs.Devoir
Imports Libs.Soumission
Imports System.IO.File

Namespace Download
Partial Public Module ModuleDownload

    ''' <summary>
    ''' Builds a supplementary client row for a fiche from the download record, adds the client's
    ''' email rows, and passes a matching earlier operation to Renversement.bp for RII transactions.
    ''' Text placed in the hand-built SQL goes through a helper that doubles backslashes and single
    ''' quotes, so a value such as O'Brien stays inside its quotes. The client insert and
    ''' LAST_INSERT_ID() run as one batch, and the returned id keys the rows written afterwards by
    ''' PhoneSaveAll, and by addUnEMailClient when a caller passes that id to it. Errors while
    ''' reading phones or during the RII step are recorded on trans.AjoutWarning rather than thrown.
    ''' </summary>
    Private Function EchapperTexteSql(ByVal valeur As String) As String
        If valeur Is Nothing Then Return String.Empty
        Return valeur.Replace("\", "\\").Replace("'", "''")
    End Function

    ''' <summary>
    ''' Name, first name, relationship code and birth date come from the caller, while phones and
    ''' address come from the 9BIS and 6COM records of trans. The return value is the new PKClient.
    ''' </summary>
    Private Function CreerClientSupp(ByVal NumFiche As Long, ByRef trans As cDownload, _
                       ByVal Nom As String, ByVal Prenom As String, _
                       ByVal Relindiv As String, ByVal DateNaissance As Date, _
                       ByRef userOuvert As cEmployee) As Long
        Dim ld_5bis As cDownload.ld_5BIS = trans.Get_5BIS
        Dim ld_5VELVOVO As cDownload.ld_5VELVOVO = Nothing
        Dim ld_9BIS As cDownload.ld_9BIS = trans.Get_9BIS

        ' Relationship id 10 is kept when the code is blank. It is also the fallback passed to the
        ' lookup when no row matches the code.
        Dim NumRelIndividu As Long = 10
        ' The code is trimmed only for this test, so " 2 " also becomes "S" and is then looked up
        ' as CodeCSIO='S'.
        If Relindiv.Trim = "2" Then Relindiv = "S"

        ' Question marks are removed before both the test and the lookup, so a code of "??" counts
        ' as blank and keeps 10.
        If Relindiv.Trim.Replace("?", "") <> "" Then
            NumRelIndividu = G_DBConnection.GetDataScalar("SELECT PKRelIndividu FROM `LstRelationIndividu` WHERE CodeCSIO='" & EchapperTexteSql(Relindiv.Trim.Replace("?", "")) & "';", 10)

        End If
        ' The insert is positional. Salutation fills the TypeClient column, Civilite fills
        ' CodeSalut and Statut fills CodeStatut.
        Dim Salutation As String = "Personnel"
        DebugMsgBox("Mettre une salutation par defaut selon la bd et non hardcoder")
        Dim Civilite As String = "-"
        DebugMsgBox("Mettre un statut client par defaut selon la bd et non hardcoder")
        Dim Statut As String = "-"


        Dim SansTexte As String = String.Empty
        ' These are seeded from 9BIS and then extended by the 6COM loop. strTel4 goes to TelCell,
        ' strTel3 to TelTrav and strTel2 to Telephone.
        Dim strTel4 As String = ExtractPhone(ld_9BIS.FAX.ValueSans)
        Dim strTel3 As String = ExtractPhone(ld_9BIS.PHONE_1.ValueSans)
        Dim strTel2 As String = ExtractPhone(ld_9BIS.PHONE.ValueSans)

        ' Codes 02 and 04 both go to strTel4, 03 to strTel2 and 08 to strTel3, and any other code
        ' is ignored here. An extension adds " #" and the COMN2 value, so COMN2 "22" appends "
        ' #22" to the extracted number.
        Try
            For Each rowTelephone As cDownload.ld_6COM In trans.Get_6COMs
                If rowTelephone.COMNR.ValueSans.Trim <> String.Empty Then

                    If rowTelephone.CHNCD.ValueSans.Trim = "02" Then
                        strTel4 = AddNewPhone(strTel4, ExtractPhone(rowTelephone.COMNR.ValueSans.Trim) & IIf(rowTelephone.COMN2.ValueSans.Trim <> "", " #" & rowTelephone.COMN2.ValueSans.Trim, ""), 24)
                    ElseIf rowTelephone.CHNCD.ValueSans.Trim = "03" Then
                        strTel2 = AddNewPhone(strTel2, ExtractPhone(rowTelephone.COMNR.ValueSans.Trim) & IIf(rowTelephone.COMN2.ValueSans.Trim <> "", " #" & rowTelephone.COMN2.ValueSans.Trim, ""), 24)

                    ElseIf rowTelephone.CHNCD.ValueSans.Trim = "04" Then
                        strTel4 = AddNewPhone(strTel4, ExtractPhone(rowTelephone.COMNR.ValueSans.Trim) & IIf(rowTelephone.COMN2.ValueSans.Trim <> "", " #" & rowTelephone.COMN2.ValueSans.Trim, ""), 24)

                    ElseIf rowTelephone.CHNCD.ValueSans.Trim = "08" Then
                        strTel3 = AddNewPhone(strTel3, ExtractPhone(rowTelephone.COMNR.ValueSans.Trim) & IIf(rowTelephone.COMN2.ValueSans.Trim <> "", " #" & rowTelephone.COMN2.ValueSans.Trim, ""), 24)

                    End If
                End If
            Next
        Catch ex As Exception
            ' An exception ends the loop, but the numbers already merged are kept and still
            ' inserted.
            trans.AjoutWarning = "Erreur lors de la lecture des téléphones: " & ex.Message
        End Try
        ' tel3 fills the Sexe column with a single space and tel2 fills PermisConduire with an
        ' empty string.
        Dim tel3 As String = " "
        Dim tel2 As String = ""
        Dim Occupation As String = ""

        Dim CodeCSIO As String = ""


        If Not ld_5VELVOVO Is Nothing Then
            Occupation = GetProfessionDesc(ld_5VELVOVO.EMPCD.ValueSans.Trim, userOuvert.CodeLangueCourrante)
            If ld_5VELVOVO.BIRDT.AvecData Then DateNaissance = ld_5VELVOVO.BIRDT.Value
            CodeCSIO = G_DBConnection.GetDataScalar("SELECT Desc" & userOuvert.CodeLangueCourrante & " FROM EvrorenPublic.CodeCSIO WHERE Groupe='EMPL' AND CODE='" & EchapperTexteSql(ld_5VELVOVO.EMPL.ValueSans.Trim) & "';", "---")
        End If

        Dim strAdress3 As String = (ld_9BIS.ADLN1.ValueSans & ld_9BIS.ADLN2.ValueSans).Trim
        Dim Apt As String = ""
        '''Pays inconnu ici
        Dim Ville As String = ld_9BIS.CITY.ValueSans.Trim
        Dim zip As String = ld_9BIS.POSCD.ValueFormatterSans.Trim
        Dim Etat As String = ld_9BIS.PROV.ValueSans
        ' Only an exact PQ or QC becomes "QUÉBEC". Any other province value is stored as received,
        ' without trimming.
        If Etat = "PQ" Or Etat = "QC" Then Etat = "QUÉBEC"
        ' Unlike the CreerClient lookup, this call passes no fallback value.
        Dim NumCat As Long = G_DBConnection.GetDataScalar("SELECT FKCategorie FROM FicheClient WHERE PKFicheClient=" & NumFiche & ";")
        Dim Antecedants As String = ""
        Dim AntecedantsNote As String = "N/A"
        Dim Contrat As String = ""
        Dim ContratNote As String = "N/A"
        Dim Annule As String = ""
        Dim AnnuleNote As String = "N/A"
        Dim Consentement As String = ""
        Dim ConsentementNote As String = "N/A"
        Dim Divers As String = ""
        Dim AttDe As String = String.Empty
        ' The birth date is written without zero padding, so 7 March 1985 becomes '1985-3-7'.
        Dim ReqClient As String = "INSERT INTO `Clients` (`PKClient`, `FKFicheClient`, `FKRelIndividu`, `FKCategorie`, `TypeClient`, `CodeSalut`, `CodeStatut`, " & _
                                  "`NomSalut`, `Nom`, `Prenom`, `TelCell`, `TelTrav`, `Telephone`, `Sexe`, `PermisConduire`, `DateNaissance`, `Occupation`, `Employeur`, " & _
                                  "`Adresse`, `Rue`, `App`, `Ville`, `CodePostal`, `Province`, `Pays`, `Courriel`, `Antecedents`, `AntecedentsNote`, `Contrat`, `ContratNote`, " & _
                                  "`Annule`, `AnnuleNote`, `Consentement`, `ConsentementNote`, `AttDe`, `UpdateDate`)" & _
                                  "VALUES(NULL, " & NumFiche & ", " & NumRelIndividu & ", " & NumCat & ", " & _
                                  "'" & Salutation & "', '" & Civilite & "', '" & Statut & "', '" & EchapperTexteSql(SansTexte) & "', '" & EchapperTexteSql(Nom) & "', " & _
                                  "'" & EchapperTexteSql(Prenom) & "', '" & EchapperTexteSql(strTel4) & "', '" & EchapperTexteSql(strTel3) & "', '" & EchapperTexteSql(strTel2) & "', '" & tel3 & "', '" & tel2 & "', '" & DateNaissance.Year & "-" & DateNaissance.Month & "-" & DateNaissance.Day & "', '" & EchapperTexteSql(Occupation) & "', '" & EchapperTexteSql(CodeCSIO) & "', " & _
                                  "'" & "" & "', '" & EchapperTexteSql(strAdress3) & "', '" & EchapperTexteSql(Apt) & "', '" & EchapperTexteSql(Ville) & "', '" & EchapperTexteSql(zip) & "', '" & EchapperTexteSql(Etat) & "', '', '" & EchapperTexteSql(Antecedants) & "', " & _
                                  "'" & AntecedantsNote & "', '" & Contrat & "', '" & ContratNote & "', '" & Annule & "', '" & AnnuleNote & "', '" & Consentement & "', '" & ConsentementNote & "', '" & Divers & "', '" & EchapperTexteSql(AttDe) & "', NOW());"

        ' When PhoneNumber exists, the three phone columns are dropped and the numbers are stored
        ' through PhoneSaveAll instead. The tests on this line and before PhoneSaveAll must agree,
        ' or the phones are stored in neither place.
        If G_DBConnection.TableExist("PhoneNumber", "DATABASE()") = True Then
            ReqClient = "INSERT INTO `Clients` (`PKClient`, `FKFicheClient`, `FKRelIndividu`, `FKCategorie`, `TypeClient`, `CodeSalut`, `CodeStatut`, " & _
                                      "`NomSalut`, `Nom`, `Prenom`, `Sexe`, `PermisConduire`, `DateNaissance`, `Occupation`, `Employeur`, " & _
                                      "`Adresse`, `Rue`, `App`, `Ville`, `CodePostal`, `Province`, `Pays`, `Courriel`, `Antecedents`, `AntecedentsNote`, `Contrat`, `ContratNote`, " & _
                                      "`Annule`, `AnnuleNote`, `Consentement`, `ConsentementNote`, `AttDe`, `UpdateDate`)" & _
                                      "VALUES(NULL, " & NumFiche & ", " & NumRelIndividu & ", " & NumCat & ", " & _
                                      "'" & Salutation & "', '" & Civilite & "', '" & Statut & "', '" & EchapperTexteSql(SansTexte) & "', '" & EchapperTexteSql(Nom) & "', " & _
                                      "'" & EchapperTexteSql(Prenom) & "', '" & tel3 & "', '" & tel2 & "', '" & DateNaissance.Year & "-" & DateNaissance.Month & "-" & DateNaissance.Day & "', '" & EchapperTexteSql(Occupation) & "', '" & EchapperTexteSql(CodeCSIO) & "', " & _
                                      "'" & "" & "', '" & EchapperTexteSql(strAdress3) & "', '" & EchapperTexteSql(Apt) & "', '" & EchapperTexteSql(Ville) & "', '" & EchapperTexteSql(zip) & "', '" & EchapperTexteSql(Etat) & "', '', '" & EchapperTexteSql(Antecedants) & "', " & _
                                      "'" & AntecedantsNote & "', '" & Contrat & "', '" & ContratNote & "', '" & Annule & "', '" & AnnuleNote & "', '" & Consentement & "', '" & ConsentementNote & "', '" & Divers & "', '" & EchapperTexteSql(AttDe) & "', NOW());"

        End If
        ' PhoneSaveAll reads 9BIS and 6COM again from trans, so the merged strings built above are
        ' not used for the PhoneNumber rows.
        Dim numClient As Long = G_DBConnection.GetDataScalar(ReqClient & "SELECT LAST_INSERT_ID();")
        If G_DBConnection.TableExist("PhoneNumber", "DATABASE()") = True Then
            PhoneSaveAll(trans, numClient)
        End If
        Return numClient
    End Function

    ''' <summary>
    ''' Only 6COM entries with channel code 01 and a non-blank COMNR become eMail rows. An address
    ''' the client already has is skipped, so running this twice adds no duplicates.
    ''' </summary>
    Private Sub addUnEMailClient(ByRef trans As cDownload, ByVal NumClient As Integer)
        Dim ld_6COM As cDownload.ld_6COM
        Dim EMailAttributes As Dictionary(Of String, String)
        Dim numEmail As Integer
        Dim ieMainEmail As Integer = 1

        For Each ld_6COM In trans.Get_6COMs
            If (ld_6COM.COMNR.ValueSans.Trim <> String.Empty) AndAlso (ld_6COM.CHNCD.ValueSans.Trim = "01") Then
                ' The check compares the address with the single quotes removed, through a LIKE
                ' pattern scoped to this client.
                If G_DBConnection.GetDataScalarNumeric("SELECT COUNT(*) FROM eMail WHERE eMail LIKE '" & EchapperTexteSql(ld_6COM.COMNR.ValueSans.Trim.Replace("'", "")) & "' AND FkClient=" & NumClient & ";", 0) = 0 Then
                    EMailAttributes = New Dictionary(Of String, String)
                    EMailAttributes.Add("FKClient", NumClient)
                    EMailAttributes.Add("FaceType", "0")
                    EMailAttributes.Add("FKProp", "0")
                    EMailAttributes.Add("eMail", ld_6COM.COMNR.ValueSans.Trim)
                    EMailAttributes.Add("FKeMailType", "2")
                    EMailAttributes.Add("Actif", "1")
                    ' Main is 1 only on the first row actually inserted. Skipped duplicates do not
                    ' clear it.
                    EMailAttributes.Add("Main", ieMainEmail.ToString)

                    ieMainEmail = 0
                    numEmail = G_DBConnection.Insert("eMail", EMailAttributes)

                    ' Courriel keeps a comma-separated list of eMail ids. For example, an empty
                    ' value becomes '57' and a second address then makes it '57,58'.
                    G_DBConnection.ExecuteNonQueryDistant("UPDATE Clients SET Courriel= IF(ISNULL(Courriel) OR Courriel='','" & numEmail.ToString & "',CONCAT(Courriel,',','" & numEmail.ToString & "')) WHERE PKClient=" & NumClient.ToString & ";")

                    EMailAttributes.Clear()
                    EMailAttributes = Nothing
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Acts only when the CBPUR purpose is RII, the company row has RIIRenvers set and CPREM(0) is
    ''' non-zero. Billing code A also needs FactureAgence, while any other code needs FactureDirect.
    ''' </summary>
    Private Sub RIIAvecRenversement(ByRef trans As cDownload, ByRef InfoCie As DataRow, _
                                    ByVal NumClient As Integer, _
                                    ByVal NumPolice As Integer, _
                                    ByRef userDL As cEmployee)
        Try


            If trans.Get_2TRG.CBPUR.Value.ToUpper = "RII" AndAlso InfoCie("RIIRenvers") <> 0 AndAlso trans.Get_5BPI.CPREM(0) <> 0 Then

                Dim ld_5BPI As cDownload.ld_5BPI = trans.Get_5BPI

                If (ld_5BPI.BLMCD.ValueAD.ToUpper = "A" AndAlso InfoCie("FactureAgence") <> 0) OrElse (ld_5BPI.BLMCD.ValueAD.ToUpper <> "A" AndAlso InfoCie("FactureDirect") <> 0) Then

                    Dim dtOperationsRII As DataTable
                    ' Candidates belong to this client and policy and are dated more than two
                    ' minutes before now. They must share the transaction's effective date, have
                    ' Code N or R, be unreversed and have a non-zero gross amount. A DEP operation
                    ' is matched on its SousCode instead, so DEP with SousCode R qualifies.
                    dtOperationsRII = G_DBConnection.GetDataTable("SELECT NumOperation FROM Operation WHERE FKClient =" & NumClient & " AND FKPolice=" & NumPolice & " AND DateOp < ADDDATE(NOW(), INTERVAL -2 MINUTE) AND DateEff='" & trans.GET_2TRG.EFFDT(ld_5BPI.EFFDT.Value) & "' AND IF(`Code`='DEP',SousCode,`Code`) IN ('N' , 'R') AND `Renverse`=0 AND MontantBrut<>0;", False)


                    ' Only the first returned row is passed on, and the warning is added only when
                    ' that call returns True.
                    If dtOperationsRII.Rows.Count >= 1 AndAlso Renversement.bp(userDL, dtOperationsRII.Rows(0).Item("NumOperation").ToString, NumClient, "Renversement automatique de RII", "") = True Then

                        trans.AjoutWarning = "Renversement automatique de RII, op: " & dtOperationsRII.Rows(0).Item("NumOperation").ToString
                    End If

                End If
            End If

        Catch ex As Exception
            ' Any exception, including a missing InfoCie column, ends the step with a warning.
            trans.AjoutWarning = "Renversement automatique de RII non effectué: " & ex.Message
            Return

        End Try

    End Sub
End Module

End Namespace
