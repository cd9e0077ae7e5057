' Modal dialog for choosing among the branches the current employee has rights to. The constructor
' queries them, Load binds them and closes at once with OK when only one row exists, and the
' caller then reads GetSucc.
Imports BelmeRen

Public Class frmSelectionSuccursale

    Dim m_DataTable As BelmeRen.cEvrorenDataTable
    Dim m_Succursale As Nullable(Of Integer) = Nothing
    Public Sub New(ByRef user As BelmeRen.cEmployee)

        m_user = user

        InitializeComponent() 
        LogInformation.Initialize()
        LogInformation.LogOpenCloseEvent = False
        ' GROUP BY ID collapses several right rows for the same branch into one row.
        Dim sql As String = "SELECT ID, NomLongEN, NomLongFR FROM DroitUtilisateurs LEFT JOIN Succursales ON DroitUtilisateurs.FKSuccursale = Succursales.ID WHERE FKEmployer = " & m_user.ID & " GROUP BY ID"
        m_DataTable = G_DBConnection.GetDataTable(sql, False)
        ' Cancel is the default, so closing the window any way other than the button reports
        ' Cancel.
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub frmSelectionSuccursale_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load
        ' The handler is detached while binding because, until ValueMember is set, SelectedValue
        ' is the whole bound item rather than its ID. It is then called once by hand to record the
        ' first row.
        RemoveHandler cboSuccursale.SelectedValueChanged, AddressOf cboSuccursale_SelectedValueChanged
        cboSuccursale.DataSource = m_DataTable
        ' The language code is appended to the column name, so FR shows NomLongFR.
        cboSuccursale.DisplayMember = "NomLong" & m_user.CodeLangueCourrante
        cboSuccursale.ValueMember = "ID"
        AddHandler cboSuccursale.SelectedValueChanged, AddressOf cboSuccursale_SelectedValueChanged
        cboSuccursale_SelectedValueChanged(Nothing, Nothing)
        If m_DataTable.Rows.Count = 1 Then
            btnSelectionner_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub btnSelectionner_Click(sender As System.Object, e As System.EventArgs) Handles btnSelectionner.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Public ReadOnly Property GetNumberSucc As Integer
        Get
            Return m_DataTable.Rows.Count
        End Get
    End Property

    Public ReadOnly Property GetSucc As Integer
        Get
            If m_Succursale.HasValue Then Return m_Succursale.Value
            ' Falls back to the first row, and throws if the query returned none.
            Return Integer.Parse(m_DataTable.Rows(0).Item("ID").ToString)
        End Get
    End Property

    Private Sub cboSuccursale_SelectedValueChanged(sender As Object, e As System.EventArgs) Handles cboSuccursale.SelectedValueChanged
        If Not cboSuccursale.SelectedValue Is Nothing AndAlso Not String.IsNullOrEmpty(cboSuccursale.SelectedValue.ToString) Then
            m_Succursale = Integer.Parse(cboSuccursale.SelectedValue.ToString)
        End If
    End Sub
End Class
