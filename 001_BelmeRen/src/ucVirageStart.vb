''' <summary>
''' The shared task queue at the top of TacheAsker (written from its callers: TacheAsker.vb). The user
''' takes the next open task nobody holds (Taches.FKEmployerOpenBy), then completes it, postpones it,
''' gives it back or starts a new client; the task in hand is shown by a TaskInterpreter.
''' </summary>
Public Class ucVirageStart
    Inherits System.Windows.Forms.UserControl

    Friend WithEvents lblHead As New EvrorenLabel With {.Name = "lblHead"}
    Friend WithEvents picActivity As New PictureBox With {.Name = "picActivity"}
    Friend WithEvents pnlTache As New Panel With {.Name = "pnlTache"}
    Friend WithEvents btLoad As New EvrorenButton With {.Name = "btLoad"}
    Friend WithEvents btGiveBack As New EvrorenButton With {.Name = "btGiveBack"}
    Friend WithEvents btDelay As New EvrorenButton With {.Name = "btDelay"}
    Friend WithEvents btNouveau As New EvrorenButton With {.Name = "btNouveau"}
    Friend WithEvents btCompleter As New EvrorenButton With {.Name = "btCompleter"}

    ''' <summary>
    ''' Set through SetUser; its ID is read by ShowTache and by the complete and delay handlers, so
    ''' it must be assigned before a task is taken.
    ''' </summary>
    Private m_User As cEmployee
    ''' <summary>
    ''' ID of the task in hand, 0 when none; SetButtons and Free decide everything from whether it
    ''' is 0.
    ''' </summary>
    Private m_PKTache As Integer = 0

    Public Event TacheSelected(ByRef sender As TaskInterpreter)
    Public Event NewClient()
    Public Event TaskClosed()

    Public Sub New()
        Dim tlpButtons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .AutoSize = True}
        tlpButtons.Controls.AddRange(New Control() {btLoad, btCompleter, btDelay, btGiveBack, btNouveau})
        ' Each button then grows to fit the caption that LoadTextValues sets later.
        For Each bt As Button In tlpButtons.Controls
            bt.AutoSize = True
        Next
        lblHead.Dock = DockStyle.Top
        picActivity.Dock = DockStyle.Left
        picActivity.Width = 20
        pnlTache.Dock = DockStyle.Fill
        ' The Fill panel is added first because docking is laid out from the last control back, so
        ' the header, buttons and icon take their edges before the panel fills the rest.
        Me.Controls.AddRange(New Control() {pnlTache, picActivity, tlpButtons, lblHead})
        ' With m_PKTache still 0, only the Load button starts enabled.
        SetButtons()
    End Sub

    Public WriteOnly Property SetUser As cEmployee
        Set(value As cEmployee)
            m_User = value
        End Set
    End Property

    Public Sub LoadTextValues(ByVal NavigHead As String, ByVal Activity As Image, ByVal GiveBack As String, ByVal Delay As String, ByVal Nouveaux As String, ByVal Completer As String, ByVal LoadActivity As String)
        lblHead.Text = NavigHead
        picActivity.Image = Activity
        btGiveBack.Text = GiveBack
        btDelay.Text = Delay
        btNouveau.Text = Nouveaux
        btCompleter.Text = Completer
        btLoad.Text = LoadActivity
    End Sub

    ''' <summary>
    ''' Gives back the task in hand, then takes FKTache when it is not 0.
    ''' </summary>
    Public Sub Free(ByVal FKTache As Integer)
        ' A held task is released and its view removed before another is shown, so the panel never
        ' holds two interpreters.
        If m_PKTache <> 0 Then
            TacheModule.LibereTache(m_PKTache)
            CloseTache()
        End If
        If FKTache <> 0 Then ShowTache(FKTache)
    End Sub

    Private Sub btLoad_Click(sender As Object, e As EventArgs) Handles btLoad.Click
        Dim PKTache As Integer = TacheModule.PrendreTache()
        ' A 0 result shows nothing and leaves Load enabled.
        If PKTache <> 0 Then ShowTache(PKTache)
    End Sub

    Private Sub btCompleter_Click(sender As Object, e As EventArgs) Handles btCompleter.Click
        TacheModule.CompleteTache(m_PKTache, m_User.ID)
        CloseTache()
    End Sub

    Private Sub btDelay_Click(sender As Object, e As EventArgs) Handles btDelay.Click
        TacheModule.RepousserTache(m_PKTache, m_User.ID)
        ' Postponing also releases the task, whereas completing does not call LibereTache.
        TacheModule.LibereTache(m_PKTache)
        CloseTache()
    End Sub

    Private Sub btGiveBack_Click(sender As Object, e As EventArgs) Handles btGiveBack.Click
        Free(0)
    End Sub

    Private Sub btNouveau_Click(sender As Object, e As EventArgs) Handles btNouveau.Click
        RaiseEvent NewClient()
    End Sub

    Private Sub ShowTache(ByVal PKTache As Integer)
        Dim tk As New TaskInterpreter(PKTache)
        m_PKTache = PKTache
        ' Records this user in Taches.FKEmployerOpenBy so the task counts as held; m_PKTache is
        ' already set, so SetButtons below enables the task buttons.
        G_DBConnection.ExecuteNonQueryDistant("UPDATE Taches SET FKEmployerOpenBy = " & m_User.ID.ToString & " WHERE PkTache = " & PKTache.ToString)
        tk.Dock = DockStyle.Fill
        pnlTache.Controls.Add(tk)
        SetButtons()
        ' Listeners receive the interpreter after it is docked and shown in the panel.
        RaiseEvent TacheSelected(tk)
    End Sub

    Private Sub CloseTache()
        ' Resetting to 0 before SetButtons re-enables Load and disables the other three buttons.
        pnlTache.Controls.Clear()
        m_PKTache = 0
        SetButtons()
        RaiseEvent TaskClosed()
    End Sub

    Private Sub SetButtons()
        btLoad.Enabled = m_PKTache = 0
        btCompleter.Enabled = m_PKTache <> 0
        btDelay.Enabled = m_PKTache <> 0
        btGiveBack.Enabled = m_PKTache <> 0
    End Sub
End Class
