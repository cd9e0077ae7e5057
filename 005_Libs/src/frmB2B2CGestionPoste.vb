' Maintains the rows of the B2B2CPoste table through a grid. Every handler shares one cached
' table, loaded in Actif then NoPoste order. After each reload the grid must be rebound and the
' filter reapplied, because both act on the new table's DefaultView. New numbers are inserted
' straight into the database and then reloaded, while grid edits are written back only when Save
' is clicked.
Imports BelmeRen

Public Class frmB2B2CGestionPoste
    Inherits BelmeRen.EvrorenForm

    ''' <summary>
    ''' Replaced by each LoadTablePoste call, so any earlier binding or filter points at the old
    ''' table.
    ''' </summary>
    Dim m_tablePoste As BelmeRen.cEvrorenDataTable

    Public Sub New(ByRef user As cEmployee)
        m_user = user
        InitializeComponent()
    End Sub

    Private Sub LoadTablePoste()
        m_tablePoste = G_DBConnection.GetDataTableWithCommands("SELECT PKB2B2CPoste, NoPoste, FollowMe, TodayOnly, Actif" & vbCrLf &
                                                               "FROM B2B2CPoste" & vbCrLf &
                                                               "ORDER BY Actif, NoPoste", "PKB2B2CPoste", "")
    End Sub

    Private Sub setDGV()
        ' Binds to DefaultView, so the row filter set later also limits what the grid shows.
        dgvPhonePost.DGVDatabind(m_tablePoste.DefaultView, m_user)
    End Sub

    Private Sub frmB2B2CGestionPoste_Load(sender As Object, e As EventArgs) Handles Me.Load
        LoadTablePoste()
        setDGV()

        ApplyFilter()
        SetLogParameter()
    End Sub

    Public Overrides Sub SetLogParameter()
        MyBase.SetLogParameter()

        LogInformation.Initialize()
    End Sub

    Private Sub ApplyFilter()
        If chkShowInnactive.Checked = True Then
            m_tablePoste.DefaultView.RowFilter = ""
        Else
            ' A bare boolean column as a filter expression keeps only rows whose Actif is true.
            m_tablePoste.DefaultView.RowFilter = "Actif"
        End If
    End Sub

    Private Sub btCancel_Click(sender As Object, e As EventArgs) Handles btClose.Click
        Me.Close()
    End Sub

    Private Sub btAdd_Click(sender As Object, e As EventArgs) Handles btAdd.Click
        ' Only NoPoste is supplied, trimmed, so "  12 " is stored as "12".
        Dim nbRowAffected As Integer = G_DBConnection.Insert("B2B2CPoste", New Dictionary(Of String, String) From
                                                                           {
                                                                                {"NoPoste", txtPoste.Text.Trim}
                                                                           })

        ' Reloading brings in the new row with its generated key; the grid and filter are then
        ' redone in the same order as on load.
        LoadTablePoste()
        setDGV()
        ApplyFilter()
        txtPoste.Text = ""
        txtPoste.Focus()
    End Sub

    Private Sub txtPoste_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtPoste.KeyPress
        ' Enter adds only while the button is enabled, so it passes the same empty and duplicate
        ' check.
        If btAdd.Enabled AndAlso e.KeyChar = ChrW(Keys.Enter) Then
            btAdd_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub txtPoste_TextChanged(sender As Object, e As EventArgs) Handles txtPoste.TextChanged
        Dim enabled As Boolean = False

        If Not txtPoste.Text.IsNullOrEmpty Then
            ' Doubling quotes keeps the expression valid: a'b becomes NoPoste = 'a''b'. Select
            ' searches the whole table, so inactive rows also block duplicates.
            Dim drFoundRows As DataRow() = m_tablePoste.Select("NoPoste = '" & txtPoste.Text.Replace("'", "''") & "'")

            If drFoundRows.Count = 0 Then
                enabled = True
            End If
        End If

        btAdd.Enabled = enabled
    End Sub

    Private Sub chkShowInnactive_CheckedChanged(sender As Object, e As EventArgs) Handles chkShowInnactive.CheckedChanged
        ApplyFilter()
    End Sub

    Private Sub btSave_Click(sender As Object, e As EventArgs) Handles btSave.Click
        ' Commits a pending grid edit so the current row is included in the update.
        BindingContext(m_tablePoste.DefaultView).EndCurrentEdit()

        G_DBConnection.UpdateDataTableWithCommand(m_tablePoste, False)
    End Sub
End Class
