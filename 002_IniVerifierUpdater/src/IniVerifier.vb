Imports BelmeRen
Imports MySql.Data.MySqlClient

''' <summary>
''' Applique aux paramètres les informations de serveur sauvées par frmNewIni pour la base courante
''' (EvrorenPublic.ChangementIni). Appelé au démarrage de 003, avant la connexion.
''' </summary>
Public Module IniVerifier

    ''' <summary>
    ''' Une valeur NULL ne change rien. Sans serveur, table ou rangée, les paramètres restent tels quels.
    ''' </summary>
    Public Sub UpdateIni()
        Dim Columns As New Dictionary(Of String, String()) From {{"BDIP", {"CurrentIP", "IP"}},
            {"BDUser", {"CurrentDBUserName", "DBUserName"}}, {"BDPwd", {"CurrentDBUserPass", "DBUserPass"}}}
        Dim Changed As Boolean = False
        ' Une connexion simple: cConnectDatabase affiche un message quand le serveur ne répond pas.
        Try
            Using cn As New MySqlConnection("server=" + g_Settings("CurrentIP") + ";User Id=" + g_Settings("CurrentDBUserName") + ";Password=" _
                                            + g_Settings("CurrentDBUserPass") + ";Charset=utf8;SSL Mode=Preferred;")
                cn.Open()
                Dim cmd As New MySqlCommand("SELECT PKChangementIni FROM EvrorenPublic.ChangementIni WHERE BDName = @BDName", cn)
                cmd.Parameters.AddWithValue("@BDName", g_Settings("CurrentDBName"))
                Dim ID = cmd.ExecuteScalar()
                If ID Is Nothing Then Exit Sub
                ' La clé dépend de l'ID de la rangée, comme dans frmNewIni.
                cmd = New MySqlCommand("SELECT CONVERT(AES_DECRYPT(`BDUser`,SHA2(@Key,512)) USING utf8) AS BDUser,
CONVERT(AES_DECRYPT(`BDPwd`,SHA2(@Key,512)) USING utf8) AS BDPwd,
BDIP
FROM EvrorenPublic.ChangementIni
WHERE PKChangementIni = @ID", cn)
                cmd.Parameters.AddWithValue("@Key", EvrorenForm.getCipheringKey(CInt(ID)))
                cmd.Parameters.AddWithValue("@ID", ID)
                Using dr = cmd.ExecuteReader()
                    dr.Read()
                    For Each Column In Columns
                        If Not IsDBNull(dr(Column.Key)) Then
                            For Each Key In Column.Value
                                g_Settings(Key) = dr(Column.Key).ToString
                            Next
                            Changed = True
                        End If
                    Next
                End Using
            End Using
        Catch ex As MySqlException
            Exit Sub
        End Try
        If Changed Then g_Settings_Save()
    End Sub
End Module
