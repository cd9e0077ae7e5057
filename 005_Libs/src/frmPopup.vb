Imports BelmeRen


Public Class frmPopup
    Dim m_NbBewQuote As Integer = 0
    Dim m_ligneAss As New List(Of ucLignAss)
    Dim m_FKFicheClient As Integer = 0
    Dim m_FKSucc As Integer = 0
    Dim m_FKModule As Integer = 0
    Dim m_FKClient As Integer = 0
    Dim m_FKAssure As Integer = 0
    Dim m_mode As e_Mode
    Dim m_user As cEmployee
    Dim m_FicheClient As Integer
    ''' <summary>
    ''' Récupère la valeur de l'element checker d'un control radiobutton de la popup
    ''' </summary>
    ''' <remarks></remarks>
    Public LastCheckeRadioValue As Integer = -1
    Private WithEvents m_LastCheckeRadio As BelmeRen.EvrorenRadioButton

    ''' <summary>
    ''' DataTable pour ajouter les items source du cbChoice.
    ''' </summary>
    ''' <remarks></remarks>
    Public DataSource As New DataTable

    ''' <summary>
    ''' DataTable Display member
    ''' </summary>
    ''' <remarks></remarks>
    Public DisplayMember As String

    ''' <summary>
    ''' DataTable Value Member
    ''' </summary>
    ''' <remarks></remarks>
    Public ValueMember As String

    ''' <summary>
    ''' ID de l'evenement qui est créer lorsque la popup est créer.
    ''' </summary>
    ''' <remarks></remarks>
    Public EventID As Long = 0


    ''' <summary>
    ''' popup affichant un texte de message affiché simple: texte OK (bouton) Cancel (bouton). avec un
    ''' combobox si "Combobox" est true
    ''' </summary>
    ''' <param name="Message"></param>
    ''' <param name="Combobox"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal Message As String, ByRef user As cEmployee, Optional ByVal Combobox As Boolean = False)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the 'InitializeComponent()' call.
        cbChoice.AutoOrder = False
        lblMessage.Text = Message
        If Combobox = True Then
            cbChoice.Visible = True
        End If
        m_user = user
    End Sub


    ''' <summary>
    ''' Popup avec boutons radios
    ''' </summary>
    ''' <param name="Message"></param>
    ''' <param name="Data"></param>
    ''' <param name="user"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal Message As String, ByVal Data As Dictionary(Of String, Integer), ByRef user As cEmployee)
        Dim CheckRadio As New BelmeRen.EvrorenRadioButton
        Dim radioCumul As Integer = 0
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the 'InitializeComponent()' call.
        lblMessage.Text = Message
        ' The first radio is checked and stored before the loop, so with a non-empty Data the
        ' first entry is the default and OK always has a value to return.
        CheckRadio.Checked = True
        m_LastCheckeRadio = CheckRadio
        m_mode = e_Mode.Radio

        For Each item As KeyValuePair(Of String, Integer) In Data
            CheckRadio.Text = item.Key
            CheckRadio.NumValue = item.Value
            ' All radios sit directly on the form and so form one group. This handler keeps
            ' m_LastCheckeRadio on whichever one is checked.
            AddHandler CheckRadio.CheckedChanged, AddressOf RadioButtonChecked
            Controls.Add(CheckRadio)
            CheckRadio.Left = 230
            CheckRadio.Width = 300
            ' Radios stack under the message, 5 pixels apart. With the message at 15 and 13 high
            ' and radios 20 high, they land at 33, 58, 83.
            CheckRadio.Top = lblMessage.Top + lblMessage.Height + 5 + radioCumul * (CheckRadio.Height + 5)
            ' The form grows to 100 pixels below the last radio, leaving room for the
            ' bottom-anchored buttons.
            Me.Height = CheckRadio.Top + CheckRadio.Height + 100
            CheckRadio = New BelmeRen.EvrorenRadioButton
            radioCumul += 1
        Next
        m_user = user
    End Sub

    ''' <summary>
    ''' Event pour fixer la dernière valeur d'un radiobutton
    ''' </summary>
    Public Sub RadioButtonChecked(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim tmp As EvrorenRadioButton = sender
        If tmp.Checked = True Then
            ' Only the radio being checked is kept. The matching uncheck event from the previous
            ' one is ignored.
            m_LastCheckeRadio = tmp
        End If
    End Sub


    ''' <summary>
    ''' Popup qui permet de poser un message à l'utilisateur et à laquelle on peut choisir le texte des deux boutons.
    ''' </summary>
    ''' <param name="Message"></param>
    ''' <param name="btnOKString"></param>
    ''' <param name="btnCancelString"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal Message As String, ByVal btnOKString As String, ByVal btnCancelString As String, ByRef user As cEmployee)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        Dim SizeButtonOK = BtnOK.Width

        Dim SizeButtonCancel = btnCancel.Width
        Dim g As System.Drawing.Graphics
        g = BtnOK.CreateGraphics()
        g.Dispose()

        ' Add any initialization after the 'InitializeComponent()' call.
        lblMessage.Text = Message
        BtnOK.Text = btnOKString
        btnCancel.Text = btnCancelString
        m_user = user
    End Sub

    Public Sub New(ByRef user As cEmployee, ByVal Message As String, ByVal NbBewQuote As Integer, ByVal FKFicheClient As Integer, ByVal FKSucc As Integer, ByVal FKModule As Integer, ByVal FKClient As Integer, ByVal FKAssure As Integer)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the 'InitializeComponent()' call.
        lblMessage.Text = Message
        m_NbBewQuote = NbBewQuote
        m_FKFicheClient = FKFicheClient
        m_FKSucc = FKSucc
        m_FKModule = FKModule
        m_FKClient = FKClient
        m_FKAssure = FKAssure
        m_user = user
    End Sub


    Public Sub New(PKFinancier As Integer)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Lists one row per operation number among the financier's non-reversed operations. A null
        ' reference still shows as "number - ".
        Dim tmp = BelmeRen.mEvroren.G_DBConnection.GetDataTable("SELECT `NumOperation`, MAX(`RenversementNumOper`), `Reference`, CONCAT(CAST(`NumOperation` AS CHAR CHARSET utf8),' - ', IFNULL(`Reference`,'')) AS Display  FROM `Operation` WHERE `FKFinancier` = " & PKFinancier & " AND Renverse = 0 GROUP BY `NumOperation`", False)
        cbChoice.Visible = True


        With cbChoice
            .DataSource = tmp
            .DisplayMember = "Display"
            .ValueMember = "NumOperation"

        End With


    End Sub

    Public Sub New(ByRef user As cEmployee, mode As e_Mode)
        InitializeComponent()
        lblMessage.Text = ""
        m_user = user
        m_mode = mode
        ' In lock mode the number box takes the combobox's place at the same position.
        If mode = e_Mode.OUVERTUREUNILOCK Then
            dlknbFicheClient.Visible = True
            cbChoice.Visible = False
        End If
    End Sub


    Private Sub BtnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOK.Click
        ' OK is disabled while the lock check runs, so a second click or Enter cannot start it
        ' again. Each early return below turns it back on so the user can try another number.
        BtnOK.Enabled = False
        If m_mode = e_Mode.OUVERTUREUNILOCK Then
            ' The -1 passed here is read as "no such client file". Any other result means the
            ' number exists.
            If Integer.Parse(G_DBConnection.GetDataScalar("Select PKFicheClient from FicheClient where PKFicheClient = " & dlknbFicheClient.Value, -1).ToString()) <> -1 Then
                ' The lock is taken only when the file is free (0) or already held by this user.
                ' Zero rows changed means another employee holds it, so their name is looked up
                ' and shown instead of closing.
                If G_DBConnection.ExecuteNonQueryDistant("UPDATE FicheClient SET FKEmployerOuvertPar = " & m_user.ID & " WHERE  PKFicheClient = " & dlknbFicheClient.Value.ToString() & " AND (FKEmployerOuvertPar = 0 OR FKEmployerOuvertPar = " & m_user.ID & ")") = 0 Then
                    Dim dt = G_DBConnection.GetDataTableFromStoredProcedure("SP_V_FicheClientDetail",
                                                                            New Dictionary(Of String, Object) From
                                                                            {
                                                                                {"pWhere", " WHERE FC.PKFicheClient =" & dlknbFicheClient.Value.ToString()},
                                                                                {"pOrder", ""},
                                                                                {"pChamps", ""},
                                                                                {"pGroup", ""}
                                                                                })
                    lblMessage.ForeColor = Color.Red
                    lblMessage.Text = dt(0)("Owner_Name").ToString() & " est en utilisation de la fiche cliente"
                    BtnOK.Enabled = True
                    Return
                End If
            Else
                lblMessage.ForeColor = Color.Red
                lblMessage.Text = "Numéro de fiche client inexistant"
                BtnOK.Enabled = True
                Return
            End If
        ElseIf m_mode = e_Mode.Radio Then
            LastCheckeRadioValue = m_LastCheckeRadio.NumValue
        End If


        ' DialogResult is set before Close so the caller reads OK. Cancel only closes, which
        ' leaves a dialog opened with ShowDialog returning Cancel.
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
        BtnOK.Enabled = True
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub frmPopup_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.Enter Then
            ' Enter goes through the same OK handler and its checks.
            BtnOK.PerformClick()
        End If
    End Sub

    Private Sub frmPopup_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Each opening is logged. m_FKClient stays 0 unless the constructor taking it was used,
        ' and EventID stays available to the caller.
        EventID = EvenementTemporel.CreeNouvelEvenement(mDeltek.G_DBConnection, "NULL", If(m_user Is Nothing, 0, m_user.ID),
                                                   "NULL", m_FKClient.ToString(), "NULL", "NULL", "NULL", "NULL", "NULL",
                                                   Me.Name)

    End Sub


End Class
