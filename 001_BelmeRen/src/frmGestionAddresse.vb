''' <summary>
''' Lets the user choose, for one client, whether receipts, invoices, cheques and communications go
''' to the primary or the secondary address. On load, the client's ClientAddressToUse row sets each
''' primary/secondary pair of boxes. Saving writes the four secondary flags back and then closes the
''' form. The row key read at load is the only state that decides between insert and update.
''' </summary>
Public Class frmGestionAddresse
    Private m_FKClient As Integer
    ''' <summary>
    ''' Stays zero until LoadInfoClient finds a row, and btSave_Click treats zero as meaning no row
    ''' exists yet.
    ''' </summary>
    Private FKClientAddressToUse As Integer

    Public Sub New(ByRef user As cEmployee, ByVal FKFicheClient As Integer)
        m_user = user
        m_FKClient = FKFicheClient

        'Cet appel est requis par le concepteur.
        InitializeComponent()

    End Sub

    Private Sub frmGestionAddresse_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LoadInfoClient()
        SetLogParameter()
    End Sub

    Public Overrides Sub SetLogParameter()
        MyBase.SetLogParameter()
        LogInformation.Initialize()
    End Sub

    Private Sub LoadInfoClient()
        Dim req As String = "SELECT  PKClientAddressToUse, RecuSec, FactureSec, ChequeSec, CommunicationSec" & vbCrLf & "FROM ClientAddressToUse" & vbCrLf & "WHERE FKClient = {0}"
        Dim dtInfo As cEvrorenDataTable = mEvroren.G_DBConnection.GetDataTable(String.Format(req, m_FKClient), False)

        ' Only the first matching row is read, and with none the boxes keep their designer
        ' defaults. For example, RecuSec = True checks recuSecondaire and clears recuPrimaire.
        If dtInfo.Rows.Count > 0 Then
            FKClientAddressToUse = CInt(dtInfo.Rows(0)("PKClientAddressToUse"))
            recuPrimaire.Checked = Not CBool(dtInfo.Rows(0)("RecuSec"))
            recuSecondaire.Checked = CBool(dtInfo.Rows(0)("RecuSec"))
            facturePrimaire.Checked = Not CBool(dtInfo.Rows(0)("FactureSec"))
            factureSecondaire.Checked = CBool(dtInfo.Rows(0)("FactureSec"))
            chequePrimaire.Checked = Not CBool(dtInfo.Rows(0)("ChequeSec"))
            chequeSecondaire.Checked = CBool(dtInfo.Rows(0)("ChequeSec"))
            communicationPrimaire.Checked = Not CBool(dtInfo.Rows(0)("CommunicationSec"))
            communicationSecondaire.Checked = CBool(dtInfo.Rows(0)("CommunicationSec"))
        End If
    End Sub

    Private Sub btSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btSave.Click
        Dim values As New Dictionary(Of String, Object)

        ' Only the secondary boxes are stored, and the primary ones are rebuilt as their negation
        ' on the next load.
        values.Add("RecuSec", recuSecondaire.Checked)
        values.Add("FactureSec", factureSecondaire.Checked)
        values.Add("ChequeSec", chequeSecondaire.Checked)
        values.Add("CommunicationSec", communicationSecondaire.Checked)
        values.Add("FKClient", m_FKClient)

        If FKClientAddressToUse = 0 Then
            mEvroren.G_DBConnection.Insert("ClientAddressToUse", values)
        Else
            ' This matches on FKClient rather than the loaded row key, so every row of this client
            ' gets these values.
            mEvroren.G_DBConnection.Update("ClientAddressToUse", values, "FKClient = " & CStr(m_FKClient), False)
        End If

        Close()
    End Sub

    Private Sub btClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btClose.Click
        Close()
    End Sub
End Class
