' Lets a user choose, add and edit database connection entries kept in the ChangementIni table,
' with user name and password stored encrypted by the database server. On load the form connects,
' creates the table if it is absent, and binds the combo box to the entry names. Choosing an entry
' decrypts its fields into the text boxes. The CreatingNew flag, switched only through ChangeNew,
' decides whether Save first inserts a new row or edits the selected one; both paths end in the
' same UPDATE.
Imports BelmeRen

Public Class frmNewIni
    Private CreatingNew As Boolean = False

    Private Sub frmNewIni_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        g_LoadSettings(False, True)
        G_DBConnection = New cConnectDatabase(g_Settings("CurrentIP"),
                                              g_Settings("CurrentDBUserName"),
                                              g_Settings("CurrentDBUserPass"),
                                              g_Settings("CurrentDBName"),
                                              False, 3308)
        If G_DBConnection.TableExist("ChangementIni", "'EvrorenPublic'") = False Then
            G_DBConnection.CreateTableWhitSql("EvrorenPublic.ChangementIni", "CREATE TABLE EvrorenPublic.`ChangementIni` (
  `PKChangementIni` int(11) NOT NULL AUTO_INCREMENT,
  `BDName` varchar(50) CHARACTER SET utf8 COLLATE utf8_unicode_ci DEFAULT NULL,
  `BDUser` varbinary(128) DEFAULT NULL,
  `BDPwd` varbinary(128) DEFAULT NULL,
  `BDIP` varchar(45) CHARACTER SET utf8 COLLATE utf8_unicode_ci DEFAULT NULL,
  PRIMARY KEY (`PKChangementIni`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8", "0", "'EvrorenPublic'")
        End If
        Dim sql = "SELECT PKChangementIni, BDName FROM EvrorenPublic.ChangementIni"
        cbName.DisplayMember = "BDName"
        cbName.ValueMember = "PKChangementIni"
        ' The members are set before the source, so the combo shows names and SelectedValue gives
        ' the primary key that the other handlers rely on.
        cbName.DataSource = G_DBConnection.GetDataTable(sql, False)
    End Sub


    Private Sub cbName_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbName.SelectedIndexChanged
        ' Callers also pass Nothing for sender and e, since only the current selection is read.
        If cbName.SelectedItem IsNot Nothing AndAlso CreatingNew = False Then
            ' Condition pour ne pas être selectionné pour créer un nouveau
            Dim sql As String = String.Format("SELECT CONVERT(AES_DECRYPT(`BDUser`,SHA2('{0}',512)) USING utf8) AS BDUser,
CONVERT(AES_DECRYPT(`BDPwd`,SHA2('{0}',512)) USING utf8) AS BDPwd,
BDIP
FROM EvrorenPublic.ChangementIni
WHERE PKChangementIni = {1}", getCipheringKey(CInt(cbName.SelectedValue)), cbName.SelectedValue)
            ' The key comes from the row id, the same one Save uses to encrypt, so both must
            ' agree. With no row found the boxes keep their old text.
            Dim myData As cEvrorenDataTable = G_DBConnection.GetDataTable(sql, False)

            If myData.Rows.Count > 0 Then
                txtIP.Text = myData.Rows(0).Item("BDIP").ToString
                txtUser.Text = myData.Rows(0).Item("BDUser").ToString
                txtPwd.Text = myData.Rows(0).Item("BDPwd").ToString
            End If

        End If
    End Sub

    Private Sub btAddNew_Click(sender As Object, e As EventArgs) Handles btAddNew.Click
        ChangeNew(True)

    End Sub


    Private Sub btCancel_Click(sender As Object, e As EventArgs) Handles btCancel.Click
        If CreatingNew = True Then
            ChangeNew(False)
            cbName_SelectedIndexChanged(Nothing, Nothing)
        Else
            Me.Close()

        End If
    End Sub

    Private Sub btSave_Click(sender As Object, e As EventArgs) Handles btSave.Click
        Dim myID As Integer
        If CreatingNew = True Then
            Dim insertValues As Dictionary(Of String, String) = New Dictionary(Of String, String)
            insertValues.Add("BDName", txtBDName.Text)
            ' Only BDName is inserted here; the returned id then serves both as the encryption key
            ' source and in the UPDATE's WHERE clause.
            myID = G_DBConnection.Insert("EvrorenPublic.ChangementIni", insertValues)
            Dim cbData As cEvrorenDataTable = cbName.DataSource
            Dim myRow As DataRow = cbData.NewRow
            myRow.Item("PKChangementIni") = myID
            myRow.Item("BDName") = txtBDName.Text
            ' CreatingNew is still True when the new row is selected, so the reload handler does
            ' not overwrite the typed values before the UPDATE below reads them.
            CType(cbName.DataSource, DataTable).Rows.Add(myRow) ' Permet de ne pas avoir à relancer une requete pour recharger le cb
            cbName.SelectedValue = myID
        Else
            ' Case de modification.
            myID = CInt(cbName.SelectedValue)
        End If
        ' {0} takes the escaped plain value and {1} the row's key, which the server hashes with
        ' SHA2-512 before encrypting.
        Dim Key = "AES_ENCRYPT('{0}',SHA2('{1}',512))"

        Dim updateList As List(Of String) = New List(Of String)
        ' An empty box writes NULL, not an empty string; on reload the NULL becomes empty text
        ' again.
        If txtIP.Text.IsNullOrEmpty = False Then
            updateList.Add(String.Format("BDIP = '{0}'", SqlEscape(txtIP.Text)))
        Else
            updateList.Add("BDIP = NULL")
        End If
        If txtUser.Text.IsNullOrEmpty = False Then
            updateList.Add(String.Format("BDUser = " + Key, SqlEscape(txtUser.Text), getCipheringKey(myID)))
        Else
            updateList.Add("BDUser = NULL")
        End If
        If txtPwd.Text.IsNullOrEmpty = False Then
            updateList.Add(String.Format("BDPwd = " + Key, SqlEscape(txtPwd.Text), getCipheringKey(myID)))
        Else
            updateList.Add("BDPwd = NULL")
        End If
        Dim sql As String = "UPDATE EvrorenPublic.ChangementIni SET {0} WHERE PKChangementIni = {1}"
        ' The parts are joined by commas, e.g. "BDIP = NULL,BDUser = AES_ENCRYPT(...),BDPwd =
        ' NULL".
        G_DBConnection.ExecuteNonQueryDistant(String.Format(sql, Join(updateList.ToArray, ","), myID))
        ' Leaving creation mode afterwards reloads the selected entry from the saved row.
        If CreatingNew = True Then
            ChangeNew(False)
        End If

    End Sub

    ''' <summary>
    ''' Backslashes are doubled before quotes, so "it's" becomes "it''s" and "a\b" becomes "a\\b".
    ''' Nothing comes back unchanged.
    ''' </summary>
    Private Shared Function SqlEscape(ByVal value As String) As String
        If value Is Nothing Then
            Return value
        End If
        Return value.Replace("\", "\\").Replace("'", "''")
    End Function

    Private Sub ChangeNew(ByVal HisNew As Boolean)
        Me.CreatingNew = HisNew
        btAddNew.Enabled = Not HisNew
        Me.CreatingNew = HisNew
        cbName.Visible = Not HisNew
        txtBDName.Visible = HisNew
        ' Entering creation mode clears the boxes for new input; leaving refills them from the
        ' current selection.
        If HisNew = True Then
            txtIP.Text = ""
            txtPwd.Text = ""
            txtUser.Text = ""
        Else
            cbName_SelectedIndexChanged(Nothing, Nothing)
        End If
    End Sub
End Class
