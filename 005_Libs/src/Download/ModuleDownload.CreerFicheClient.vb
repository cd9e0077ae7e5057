' Creates a client record (fiche) and its clients from one downloaded transaction, with helpers
' for formatting phone numbers and for optional rounding. CreerFicheClient collects defaults from
' the company row and from database lookups, inserts the FicheClient row, and then calls
' CreerClient for the main client. It then links that client back to the fiche and calls
' CreerClientSupp for each extra driver or insured.
Imports BelmeRen

Namespace Download
Partial Public Module ModuleDownload

#Region "Création des tables de downloads vers Articles, fichier main"
    ''' <summary>
    ''' Returns the new PKFicheClient. The main client is created only after the fiche exists,
    ''' because CreerClient and CreerClientSupp both receive PkFiche.
    ''' </summary>
    Public Function CreerFicheClient(ByRef trans As cDownload,
                                     ByRef InfoCie As DataRow,
                                     ByRef userOuvert As cEmployee,
                                     ByVal csioMode As eCSIOMode) As Int64

        Dim PkFiche As Int64
        Dim PkClient As Int64
        Dim FKSuccursale As Int64
        Dim PkCabinet As Int64
        Dim ReqInsert As String
        Dim FkLangue As Int64 = 1
        Dim FKProfil As Int64
        Dim FKEmployerOuvertPar As Int64
        Dim ProdDefaut As Int64
        Dim LienNoClient As String
        Dim TmpModule As Long
        Dim FKCategorie As Int64 = 0

        ' The transaction's language code decides FkLangue: "E" gives 1 and "F" gives 0. Any other
        ' code, including blank, falls back to the opening user's current language.
        Select Case trans.Get_5BPI.LANCD.ValueSans.ToUpper
            Case "E"
                FkLangue = 1
            Case "F"
                FkLangue = 0
            Case Else
                FkLangue = userOuvert.IdLangueCourrant
        End Select
        ' trouver le cabinet propriétaire de se client FA
        PkCabinet = InfoCie.Item("FKCabinet")

        ' Trouver le pk de la siccursale par defaut
        FKSuccursale = InfoCie.Item("FKSuccursale")
        ' A company row with no default branch (0) takes the first row of Succursales, so the
        ' module lookup below still filters on a real branch.
        If FKSuccursale = 0 Then
            FKSuccursale = G_DBConnection.GetDataScalar("Select ID from Succursales" & vbCrLf & "LIMIT 0,1;")
        End If

        'recuperer la pk du profil client donc FKProfil
        FKProfil = G_DBConnection.GetDataScalar("Select PKProfil from Profils " &
                                                "WHERE FKCabinet=" & PkCabinet & " AND DescFR='Client' " &
                                                "ORDER BY CustomOrder LIMIT 0,1;")
        DebugMsgBox("Refaire la requete de profils de fiche client")
        ' Dans le cas des CQUOTE le profil par defaut est Prospect
        ' Note que si le profil prospect avait été supprimé, on seras quand meme
        ' dans la bonne branche (ici CQuote)
        If csioMode = eCSIOMode.CQuote Then
            ' The Client profile found above is passed as the second argument, so the CQuote
            ' lookup has that value to go on when it runs.
            FKProfil = G_DBConnection.GetDataScalar("Select PKProfil from Profils " &
                                                    "WHERE FKCabinet=" & PkCabinet & " AND DescFR='Prospect' " &
                                                    "ORDER BY CustomOrder LIMIT 0,1;", FKProfil)
        End If

        ' Trouver le module une fiche clients (FKModule)
        TmpModule = G_DBConnection.GetDataScalar("Select PkModule from Modules " &
                                                 "WHERE FKCabinet=" & PkCabinet &
                                                 " AND FKSuccursale=" & FKSuccursale &
                                                 " ORDER BY CustomOrder LIMIT 0,1;")

        FKEmployerOuvertPar = 0

        ' Trouver la categorie par defaut
        DebugMsgBox("Ajuster les catégories pour en avoir une par defaut pour le download")
        ' This query has no ORDER BY or LIMIT, so when several active system categories exist,
        ' which one is returned depends on the database.
        FKCategorie = G_DBConnection.GetDataScalar("SELECT PKCategorie FROM Categories" &
                                                   " WHERE FKCabinet=" & PkCabinet &
                                                   " AND Active <> 0" &
                                                   " AND `System`<>0;")

        LienNoClient = "Y"

        ' This product may be replaced by the database-specific rules below.
        ProdDefaut = InfoCie.Item("FKProdDefaut")

        ' Regle spéciales afin de sceller l'affectation au produit au module Groupe pour ces clients, en cas de retour du client pour 2015
        If G_Settings.Item("CurrentDBName").ToUpper = "BRABENO" Then
            ' Replace on a number turns it into its digit string, for example 3166 into "3166", so
            ' each Case compares strings with the trimmed BACNO. A BACNO that matches none of
            ' these keeps the module found by the query and the company's default product.
            Select Case trans.Get_5BPI.BACNO.Value.Trim
                Case Replace(3166, " ", "")
                    TmpModule = 4
                    ProdDefaut = 4
                Case Replace(11090, " ", "")
                    TmpModule = 4
                    ProdDefaut = 4
                Case Replace(20290, " ", "")
                    TmpModule = 4
                    ProdDefaut = 4
                Case Replace(505, " ", "")
                    TmpModule = 4
                    ProdDefaut = 4
                Case Replace(11091, " ", "")
                    TmpModule = 6
                    ProdDefaut = 13
                Case Replace(3996, " ", "")
                    TmpModule = 6
                    ProdDefaut = 13
                Case Replace(515, " ", "")
                    TmpModule = 6
                    ProdDefaut = 13
                Case Replace(11092, " ", "")
                    TmpModule = 5
                    ProdDefaut = 12
                Case Replace(4189, " ", "")
                    TmpModule = 5
                    ProdDefaut = 12
                Case Replace(507, " ", "")
                    TmpModule = 5
                    ProdDefaut = 12
            End Select
        End If

        ' Values map to the column list by position, so both lists must change together. Counted
        ' that way, ProdDefaut fills FKEmploye and the three 'Y' values fill Interet, HonProf and
        ' TPA. FKClient and FKAssure start as -1 until the client exists.
        ReqInsert = "INSERT INTO `FicheClient` " +
                    "(`PKFicheClient`, `FKLangue`, `FKCabinet`, `FKSucc`, " + ' 3
                    " `FKModule`, " +                               ' 4 Voir procedure Client: custombusinesslogic FKProduit dans différent fonction
                    " `FKEmploye`, " +
                    " `FKClient`, " +
                    " `FKAssure`, " +
                    " `FKCategorie`, " +
                    " `FKProfil`, " +
                    " `Reference`, " +
                    " `Solicitation`, " +
                    " `LienNoClient`, " +
                    " `Interet`, " +
                    " `HonProf`, " +
                    " `TPA`, " +
                    " `FKEmployerOuvertPar`) " +
                    "VALUES (NULL, " &
                    FkLangue & ",  " & PkCabinet & ",  " & FKSuccursale & ",  " &
                    TmpModule & ", " & ProdDefaut & ",  " & -1 & ",  " & -1 & ",  " &
                    FKCategorie & ",  " & FKProfil & ",  " & "''" & ",  " & "''" & ",  " & "''" & ",  " & "'" & LienNoClient & "',  " &
                    "'" + LienNoClient + "',  " &
                    "'" + LienNoClient + "',  " &
                    FKEmployerOuvertPar & ");"

        ' The insert and LAST_INSERT_ID run in one batch, so the returned ID belongs to the row
        ' this call just inserted.
        PkFiche = G_DBConnection.GetDataScalar(ReqInsert & "SELECT LAST_INSERT_ID();")


        ' Créer le client correspondant à cette fiche, et l'affecter
        PkClient = CreerClient(PkFiche, trans, userOuvert)
        ' Both the client and the insured of the fiche point to the main client, which replaces
        ' the -1 placeholders.
        G_DBConnection.ExecuteNonQueryDistant("UPDATE FicheClient Set FKClient=" & PkClient & ",FKAssure=" &
                                              PkClient & " WHERE PKFicheClient=" &
                                              PkFiche & ";")

        ' Créer tout les clients supplémentaires au cas où ils ne sont pas inclus dans le même fichier client
        Try
            ' Driver records, when present, take priority over insured records. A person whose
            ' full name equals the main insured's name is skipped, so the main client is not
            ' created twice. Only drivers supply a birth date; insureds get DateNull.
            If trans.Get_6SADs.Count > 0 Then
                For Each driver As cDownload.ld_6SAD In trans.Get_6SADs
                    If trans.Get_5BIS.INAME.NomComplet <> driver.DRVNM.NomComplet Then
                        CreerClientSupp(PkFiche, trans, driver.DRVNM.Nom, driver.DRVNM.Prenom, driver.DRACD.ValueSans, driver.BIRDT(DateNull), userOuvert)
                    End If
                Next
            Else
                For Each insured As cDownload.ld_5SNG In trans.Get_5SNGs
                    If trans.Get_5BIS.INAME.NomComplet <> insured.INAME.NomComplet Then
                        CreerClientSupp(PkFiche, trans, insured.INAME.Nom, insured.INAME.Prenom, insured.DRACD.ValueSans, DateNull, userOuvert)
                    End If
                Next
            End If
        Catch ex As Exception
            ' An exception stops the remaining supplementary clients, but the fiche and main
            ' client stay in place. The caller sees only this warning, and PkFiche is still
            ' returned.
            trans.AjoutWarning = "Erreur ajout Client supplémentaire"
        End Try

        Return PkFiche
    End Function

#End Region


    ''' <summary>
    ''' Trims the input and treats "0000000000" as no phone. Otherwise, when removing parentheses
    ''' and dashes leaves exactly 10 characters, it reformats as 3-3-4. For example, "(514)555-1234"
    ''' becomes "514-555-1234". Any other length is returned only trimmed.
    ''' </summary>
    Private Function ExtractPhone(ByVal Tel As String)

        Dim leTel As String = Tel.Trim
        If leTel = "0000000000" Then
            leTel = ""
        Else
            If leTel.Replace("(", "").Replace(")", "").Replace("-", "").Length = 10 Then
                leTel = leTel.Replace("(", "").Replace(")", "").Replace("-", "")
                If G_DBConnection.TableExist("TelAppelLocal", "DATABASE()") Then
                    ' The "1-" prefix is added only when TelAppelLocal has rows and none of them
                    ' matches both the area code and the exchange. So an empty table, or a
                    ' matching local pair, gives no prefix.
                    leTel = G_DBConnection.GetDataScalar("SELECT IF(COUNT(*) >0 AND SUM(IF(NPA='" & leTel.Substring(0, 3).Replace("\", "\\").Replace("'", "''") & "' AND NXX='" & leTel.Substring(3, 3).Replace("\", "\\").Replace("'", "''") & "',1,0))=0,'1-','') FROM TelAppelLocal;", "") & leTel.Substring(0, 3) & "-" & leTel.Substring(3, 3) & "-" & leTel.Substring(6)
                Else
                    leTel = leTel.Substring(0, 3) & "-" & leTel.Substring(3, 3) & "-" & leTel.Substring(6)
                End If

            End If
        End If
        Return leTel
    End Function

    ''' <summary>
    ''' When rounding is requested, Math.Round uses banker's rounding. For example, 2.5 with NbAfter
    ''' 0 gives 2 and 3.5 gives 4. When it is not requested, the value is returned unchanged
    ''' whatever NbAfter is.
    ''' </summary>
    Public Function MyRound(ByVal value As Double, ByVal NeedToBeRounded As Boolean, Optional NbAfter As Integer = 0) As Double
        If NeedToBeRounded Then
            Return Math.Round(value, NbAfter)
        Else
            Return value
        End If
    End Function


End Module
End Namespace
