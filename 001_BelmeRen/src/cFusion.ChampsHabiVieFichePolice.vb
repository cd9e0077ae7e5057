Imports System.Data.SqlClient
Imports MySql.Data.MySqlClient
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Wordprocessing
Imports DocumentFormat.OpenXml
Imports BelmeRen.cFonction
Imports System.Data.SqlServerCe

Partial Public Class cFusion

#Region "Fonctions Privées"

    ''' <summary>
    ''' Fills the location fields ('Fusion-Emp#') and then the lienholder fields for the same
    ''' location. The '#' in each name becomes a suffix: empty when run is 0 or 1, and two digits
    ''' otherwise, so run 2 gives "02" and run 12 gives "12". Several locations can therefore be
    ''' merged into one dictionary under distinct keys.
    ''' </summary>
    Private Shared Sub GetFaceHabiChamp(FKFicheClient As Integer, FkPolice As Integer, Sequence As Integer, NoEmplacement As Integer, run As Integer, CodeLang As String, ByRef FusionedData As Dictionary(Of String, String), ByRef Champ As String, Optional Empty As Boolean = False)

        Dim dtcoldis As DataTable
        Dim suffix As String = ""
        Dim pwhere As String
        If Not Champ.Trim = "" Then pwhere = String.Format("AND (REPLACE(ChampName,'#','') IN ({0}) OR ChampName IN ({0}))", Champ)
        dtcoldis = G_DBConnection.GetDataTable("SELECT * FROM EvrorenPublic.ColumnDisplayName WHERE TableName = 'Fusion-Emp#' " & pwhere, False)

        If run > 1 Then suffix = run.ToString("00")

        ' With Empty set, the location fields are added blank through Add, which throws if a key
        ' already exists. The lienholder lookup below still reads the database.
        If Empty Then
            For Each rowcoldis As DataRow In dtcoldis.Rows
                FusionedData.Add(rowcoldis("ChampName").ToString.Replace("#", suffix), "")
            Next

        Else
            Dim dtinfo As cEvrorenDataTable

            ' The stored procedure receives a complete WHERE clause as text. The order, field and
            ' group parameters are left blank.
            dtinfo = G_DBConnection.GetDataTableFromStoredProcedure("SP_V_DetailsEmplacement",
                        New Dictionary(Of String, Object) From {
                        {"pWhere", "WHERE HE.FKFicheClient = " & FKFicheClient & " AND HE.NoPolice = " & FkPolice & " AND HE.NoEmplacement = " & NoEmplacement & " AND HE.DlSequence =" & Sequence},
                        {"pOrder", ""},
                        {"pChamps", ""},
                        {"pGroup", ""}
                    })

            For Each rowcoldis As DataRow In dtcoldis.Rows
                Dim valeur As String = ""
                ' Only the first location row is read. With no row, every field is set to "",
                ' which overwrites any earlier value.
                If dtinfo.Rows.Count > 0 Then valeur = dtinfo.Rows(0)(rowcoldis("Display_" & CodeLang).ToString).ToString
                If FusionedData.ContainsKey(rowcoldis("ChampName").ToString.Replace("#", suffix)) Then
                    FusionedData(rowcoldis("ChampName").ToString.Replace("#", suffix)) = valeur
                Else
                    FusionedData.Add(rowcoldis("ChampName").ToString.Replace("#", suffix), valeur)
                End If

            Next
        End If
        ' The same run value is passed on, so the lienholder keys carry the same suffix as the
        ' location keys.
        GetHabiCreancierChamp(FKFicheClient.ToString, FkPolice.ToString, Sequence.ToString, NoEmplacement, run, CodeLang, FusionedData, Champ)
        dtcoldis.Dispose()
    End Sub

    ''' <summary>
    ''' Fills four lienholder slots for one location. In each stored 'Fusion-Cre#' name, every '1'
    ''' is replaced by the slot number and '#' by the run suffix. For slot 3 at run 2, each '1'
    ''' becomes '3' and '#' becomes "02". A name must therefore contain '1' only where the slot
    ''' number goes.
    ''' </summary>
    Private Shared Sub GetHabiCreancierChamp(FKFicheClient As String, NoPolice As String, DlSequence As String, NoEmplacement As Integer, run As Integer, CodeLang As String, ByRef FusionedData As Dictionary(Of String, String), ByRef Champ As String)

        ' TypeCreF and TypeCreA are fixed French and English labels. CrRueVille joins street and
        ' city with a space, and a NULL part counts as empty.
        Dim sqlquery As String = "SELECT *,
CONCAT(IFNULL(CrRue,''),' ',IFNULL(CrVille,'')) AS CrRueVille,
'Créancier' AS TypeCreF,
'Lienholder' AS TypeCreA
FROM HabiCreanciers
WHERE FKFicheClient = {0}
  AND NoPolice = {1}
  AND NoEmplacement = {2}
  AND  DlSequence = {3}"
        ' The format places NoEmplacement at {2} and DlSequence at {3}, which matches the order of
        ' the placeholders in the query.
        Dim dtHabicre As cEvrorenDataTable = G_DBConnection.GetDataTable(String.Format(sqlquery, FKFicheClient, NoPolice, NoEmplacement, DlSequence), False)
        Dim dtcoldis As DataTable
        Dim suffix As String = "", pwhere As String = ""

        If Not Champ.Trim = "" Then pwhere = String.Format("AND (REPLACE(ChampName,'#','') IN ({0}) OR ChampName IN ({0}))", Champ)
        dtcoldis = G_DBConnection.GetDataTable("SELECT * FROM EvrorenPublic.ColumnDisplayName WHERE TableName = 'Fusion-Cre#' " & pwhere, False)
        If run > 1 Then suffix = run.ToString("00")

        For cre As Integer = 1 To 4
            For Each rowcoldis As DataRow In dtcoldis.Rows

                Dim fusionname As String = rowcoldis("ChampName").ToString.Replace("1", cre.ToString).Replace("#", suffix)
                Dim fusiondata As String = String.Empty
                ' A slot beyond the number of lienholders found gets an empty string. Existing
                ' keys are overwritten in both cases.
                If dtHabicre.Rows.Count >= cre Then
                    fusiondata = dtHabicre.Rows(cre - 1)(rowcoldis("Display_" & CodeLang).ToString).ToString
                End If
                If FusionedData.ContainsKey(fusionname) Then
                    FusionedData(fusionname) = fusiondata
                Else
                    FusionedData.Add(fusionname, fusiondata)
                End If
            Next
        Next

    End Sub

    ''' <summary>
    ''' Fills the life-policy fields ('Fusion-Vie') from the first row of
    ''' SP_V_DetailsPolicesVieAvecAssure. A DBNull value, or the absence of any row, gives "".
    ''' Because this uses Add, none of these keys may already be in FusionedData.
    ''' </summary>
    Private Shared Sub GetFaceVieChamp(FKFicheClient As Integer, FKPolice As Integer, Sequence As Integer, CodeLang As String, ByRef FusionedData As Dictionary(Of String, String), ByRef Champ As String, Optional Empty As Boolean = False)

        Dim dtcoldis As DataTable
        Dim pwhere As String
        If Not Champ.Trim = "" Then pwhere = "AND ChampName IN (" & Champ & ")"

        dtcoldis = G_DBConnection.GetDataTable("SELECT * FROM EvrorenPublic.ColumnDisplayName WHERE TableName = 'Fusion-Vie' " & pwhere, False)

        Dim dt As cEvrorenDataTable = G_DBConnection.GetDataTableFromStoredProcedure("SP_V_DetailsPolicesVieAvecAssure",
            New Dictionary(Of String, Object) From {
                {"pWhere", " WHERE PV.FKFicheClient =" & FKFicheClient & " AND PV.PKPoliceVie = " & FKPolice & " AND VP.DlSequence = " & Sequence},
                {"pOrder", ""},
                {"pChamps", ""},
                {"pGroup", ""}
            })

        If dt.Rows.Count > 0 Then
            Dim drM As DataRow = dt.Rows(0)
            For Each rowcoldis As DataRow In dtcoldis.Rows
                If Not IsDBNull(drM(rowcoldis("Display_" & CodeLang).ToString)) Then
                    FusionedData.Add(rowcoldis("ChampName").ToString, drM(rowcoldis("Display_" & CodeLang).ToString).ToString)
                Else
                    FusionedData.Add(rowcoldis("ChampName").ToString, "")
                End If
            Next
        Else
            For Each rowcoldis As DataRow In dtcoldis.Rows
                FusionedData.Add(rowcoldis("ChampName").ToString, "")
            Next
        End If
        dtcoldis.Dispose()
        dt.Dispose()

    End Sub

    Private Shared Sub GetFicheClientChamp(FKFicheClient As Integer, CodeLang As String, ByRef FusionedData As Dictionary(Of String, String), ByRef Champ As String)

        Dim pwhere As String
        If Not Champ.Trim = "" Then pwhere = "AND ChampName IN (" & Champ & ")"

        Dim dtcoldis As DataTable = G_DBConnection.GetDataTable("SELECT * FROM EvrorenPublic.ColumnDisplayName WHERE TableName = 'Fusion-FC' " & pwhere, False)

        Dim dt As DataTable = G_DBConnection.GetDataTableFromStoredProcedure("SP_V_FicheClientDetail",
                                         New Dictionary(Of String, Object) From {
                                             {"pWhere", " WHERE FC.PKFicheClient =" & FKFicheClient},
                                             {"pOrder", ""},
                                             {"pChamps", ""},
                                             {"pGroup", ""}
                                         })
        Dim FKClient As Integer = G_DBConnection.GetDataScalar(String.Format("SELECT FKClient FROM FicheClient WHERE PKFicheClient = {0}", FKFicheClient), 0)

        Dim AddressSecondaire As Boolean = G_DBConnection.AddressCommunicationSecondaire(FKClient)
        Dim ListChampSecondaire As New List(Of String) From {"Cli_Rue", "Cli_App", "Cli_RueSansApp", "Cli_Ville", "Cli_CodePostal", "Cli_Province", "Cli_VilleProv"}
        For Each rowcoldis As DataRow In dtcoldis.Rows
            If dt.Rows.Count > 0 Then
                Dim suffixSec As String = ""

                If AddressSecondaire AndAlso ListChampSecondaire.Contains(rowcoldis("Display_" & CodeLang).ToString) Then
                    suffixSec = "Sec"
                End If
                FusionedData.Add(rowcoldis("ChampName").ToString, dt.Rows(0)(rowcoldis("Display_" & CodeLang).ToString & suffixSec).ToString)
            Else
                FusionedData.Add(rowcoldis("ChampName").ToString, "")
            End If
        Next

        Dim FKmodule As String = dt(0)("FC_FKModule").ToString
        Dim StrRespLst() As String

        ' FKListResponsable holds a comma-separated list of employee keys. Only its first entry is
        ' used below.
        StrRespLst = G_DBConnection.GetDataScalar("SELECT FKListResponsable FROM Modules WHERE PKModule = " & FKmodule, "").ToString.Split(",")

        Dim RespModuleNameShort As String = ""


        ' If the first entry is empty, @RespModule@ is added as an empty string. Otherwise it
        ' holds that employee's first and last name, trimmed.
        If StrRespLst.Count > 0 AndAlso Not StrRespLst(0).IsNullOrEmpty Then
            RespModuleNameShort = G_DBConnection.GetDataScalar("SELECT TRIM(CONCAT(TRIM(IFNULL(Prenom,'')),' ', TRIM(IFNULL(Nom,'')))) FROM Employers WHERE PKEmployer = " & StrRespLst(0)).ToString
        End If
        FusionedData.Add("@RespModule@", RespModuleNameShort)
        dtcoldis.Dispose()
        dt.Dispose()

    End Sub

    Private Shared Sub GetPoliceChamp(FKFicheClient As Integer, FKPolice As List(Of Integer), IsVie As Boolean, CodeLang As String, ByRef FusionedData As Dictionary(Of String, String), ByRef Champ As String, Optional Empty As Boolean = False)
        Dim chp As String, pwhere As String
        Dim dtcoldis As DataTable = Nothing


        If Not Champ.Trim = "" Then pwhere = "AND ChampName IN (" & Champ & ")"
        dtcoldis = G_DBConnection.GetDataTable("SELECT * FROM EvrorenPublic.ColumnDisplayName WHERE TableName = 'Fusion-Pol' " & pwhere, False)
        Dim strFuncPol As String
        chp = ""

        'sort les field des SP
        If IsVie Then
            strFuncPol = "SP_V_DetailsPoliceVieAvecAssure"
        Else
            chp = GetChampDetailPol()
            strFuncPol = "SP_V_DetailsPolicesAvecAssure"
        End If

        'Get les tables avec les champs si police sinon idem avec police Vie
        Dim FKPoliceList As String = String.Join(",", FKPolice.Select(Function(x) x.ToString).ToArray)
        Dim dt As DataTable = G_DBConnection.GetDataTableFromStoredProcedure(strFuncPol,
                                          New Dictionary(Of String, Object) From {
                                              {"pWhere", " WHERE P.FKFicheClient =" & FKFicheClient & String.Format(" AND  P.PoliceNum IN ({0})", FKPoliceList)},
                                              {"pOrder", ""},
                                              {"pChamps", chp},
                                              {"pGroup", ""}
                                          })

        ' When no policy is found, missing fields are added blank, and any values from an earlier
        ' call are kept.
        If dt.Rows.Count = 0 Then

            ' Continuer même si police non trouvée
            For Each rowcoldis As DataRow In dtcoldis.Rows
                If Not FusionedData.ContainsKey(rowcoldis("ChampName").ToString) Then
                    FusionedData.Add(rowcoldis("ChampName").ToString, "")
                End If

            Next

        Else
            For Each rowcoldis As DataRow In dtcoldis.Rows
                If FusionedData.ContainsKey(rowcoldis("ChampName").ToString) Then
                    FusionedData(rowcoldis("ChampName").ToString) = dt.Rows(0)(rowcoldis("Display_" & CodeLang).ToString).ToString
                Else
                    FusionedData.Add(rowcoldis("ChampName").ToString, dt.Rows(0)(rowcoldis("Display_" & CodeLang).ToString).ToString)
                End If

            Next
            FusionedData("@NOMASSURE@") = dt.Rows(0)("C_NomComplet").ToString()
        End If


        dt.Dispose()
        dtcoldis.Dispose()

    End Sub

#End Region

End Class
