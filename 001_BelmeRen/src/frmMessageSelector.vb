Option Strict On

Public Class frmMessageSelector
    ''' <summary>
    ''' user is kept in m_user; Filter is set here because Load reads it to choose which
    ''' QuickMessage Type is listed.
    ''' </summary>
    Public Sub New(ByRef user As cEmployee, TypeMessage As String)
        m_user = user
        ' Cet appel est requis par le concepteur.
        InitializeComponent()
        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        Me.Filter = TypeMessage
        Me.SetLogParameter()
    End Sub

    ''' <summary>
    ''' Runs the base log setup first, then initializes this form's log information.
    ''' </summary>
    Public Overrides Sub SetLogParameter()
        MyBase.SetLogParameter()
        Me.LogInformation.Initialize()
    End Sub

#Region "Variables"
    Private Filter As String
    Private m_data As cEvrorenDataTable
#End Region

#Region "Functions"
    ''' <summary>
    ''' Reads the selected row, so it is meant for after OK, which is enabled only while an item is
    ''' selected; with no selection the call throws.
    ''' </summary>
    Public Function GetTexte() As String
        Return (CType(CType(lstMessage.SelectedItem, DataRowView).Row("MessageFR").ToString, String))
    End Function
    ''' <summary>
    ''' Same row as GetTexte, but returns the subject trimmed, so "Rappel  " becomes "Rappel".
    ''' </summary>
    Public Function GetSujet() As String
        Return (CType(CType(lstMessage.SelectedItem, DataRowView).Row("TexteSujet").ToString.Trim, String))
    End Function
#End Region

#Region "Event"
    Private Sub frmMessageSelector_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        ' {0} puts line breaks between the SQL clauses; a missing Filter becomes empty and single
        ' quotes are doubled, so a Type of l'avis is sent as 'l''avis'. Rows come sorted by
        ' TexteSujet, which is both the shown text and the value.
        m_data = mEvroren.G_DBConnection.GetDataTable(String.Format("SELECT MessageFR, {0}MessageEN,{0}TexteSujet{0}FROM QuickMessage{0}WHERE Type = '{1}'{0}ORDER BY TexteSujet;", vbCrLf, If(Filter, String.Empty).Replace("'", "''")), False)
        lstMessage.DisplayMember = "TexteSujet"
        lstMessage.ValueMember = "TexteSujet"
        lstMessage.DataSource = m_data
    End Sub

    Private Sub lstMessage_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles lstMessage.SelectedIndexChanged
        ' SelectedIndex is -1 when the list is empty, for example after a filter matches nothing,
        ' so OK is disabled and the preview cleared.
        If lstMessage.SelectedIndex > -1 Then
            btnOk.Enabled = True
            txtPreview.Text = (CType(CType(lstMessage.SelectedItem, DataRowView).Row("MessageFR").ToString, String))
        Else
            btnOk.Enabled = False
            txtPreview.Text = String.Empty
        End If
    End Sub

    Private Sub btnOk_Click(sender As Object, e As System.EventArgs) Handles btnOk.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK

    End Sub

    Private Sub btnCancel_Click(sender As Object, e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub txtFilter_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtFilter.TextChanged
        ' An empty or blank filter rebinds the unfiltered table loaded at Load.
        If txtFilter.Text.Trim.IsNullOrEmpty Then
            lstMessage.DataSource = m_data
        Else
            ' Clone copies only the columns, so matches are imported row by row and m_data itself
            ' never changes, which lets clearing the filter restore the full list. Lowering both
            ' sides makes the match case-insensitive: "rap" finds "Rappel".
            Dim dtTemp = m_data.Clone
            Dim drTemp As DataRow
            For Each dr As DataRow In m_data.Select
                drTemp = dr
                If drTemp.Item("TexteSujet").ToString.ToLower.Contains(txtFilter.Text.ToLower) Then dtTemp.ImportRow(dr)
            Next

            lstMessage.DataSource = dtTemp
        End If
        ' A new DataSource does not raise SelectedIndexChanged, so OK and the preview follow here.
        lstMessage_SelectedIndexChanged(lstMessage, EventArgs.Empty)
    End Sub

#End Region

End Class
