' Modal dialog that lists codes for one GL identifier in a combo box and, after OK, exposes the
' chosen code's key and display text. The constructor stores the inputs, Load fetches either the
' bank-account list or the general list, and the caller reads GetPKGLCode or GetCodeName once
' ShowDialog returns OK.
Imports BelmeRen

Public Class frmSelectionCompte

    Dim m_GLID As Integer
    Dim m_OperationBancaire As Boolean

    Public ReadOnly Property GetPKGLCode As Integer
        Get
            ' Throws if nothing is selected, as when the list loaded empty, because SelectedValue
            ' is then Nothing.
            Return Integer.Parse(cmbSource.SelectedValue.ToString)
        End Get
    End Property
    Public ReadOnly Property GetCodeName As String
        Get
            Return cmbSource.Text
        End Get
    End Property

    Public Sub New(ByVal GLID As Integer, ByRef user As cEmployee, ByVal operationBancaire As Boolean)
        InitializeComponent()
        SetLogParameter()

        m_GLID = GLID
        m_user = user

        Me.m_CustomStringUsed = New List(Of String)
        Me.m_CustomStringUsed.Add("CustomStringSauvegardeTermine")
        Me.m_CustomStringUsed.Add("CustomStringSelectionnerUnCode")

        m_OperationBancaire = operationBancaire
    End Sub


    Public Overrides Sub SetLogParameter()
        MyBase.SetLogParameter()

        LogInformation.Initialize()
    End Sub

    Private Sub frmSelectionCompte_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load
        If m_OperationBancaire Then
            cmbSource.DataSource = GLCode.GetFormatedCodeListForBankAccount(m_GLID, G_DBConnection)
        Else
            cmbSource.DataSource = GLCode.GetFormatedCodeList(m_GLID, G_DBConnection)
        End If

        cmbSource.DisplayMember = "FormatedName"
        cmbSource.ValueMember = "PKGLCode"
    End Sub

    Private Sub btnCancel_Click(sender As System.Object, e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub btnSauvegarde_Click(sender As System.Object, e As System.EventArgs) Handles btnSauvegarde.Click
        ' Setting DialogResult on a modal form closes it, so neither button needs to call Close.
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub
End Class
