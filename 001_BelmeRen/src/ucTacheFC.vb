' Connects a task picker (TacheAsker1) to a policy list (UcCallCenterPolice1) and passes their
' events up to the host form with the current client key added. That key is kept in
' m_FKFicheClient and is loaded from the selected task. Users must be set before any task is
' selected, because loading policies reads the current language from UserUsed. CleanSolution and
' UnloadPolices set the key back to 0, so the next task selection reloads the policies.
Imports MercParserLibWinForm

Public Class ucTacheFC
    Private UserUsed As cEmployee
    ''' <summary>
    ''' Client key for the policies currently shown; 0 means no client is loaded.
    ''' </summary>
    Private m_FKFicheClient As Integer

    Public Event PoliceSelected(ByVal FKFicheClient As Integer, ByVal FKPolice As Integer)
    Public Event NewPolice(ByVal value As QuestionnaireType, ByVal FKFicheClient As Integer)
    Public Event CreateClient()


    Sub New()
        InitializeComponent()
    End Sub

    Public Sub PoliceCreated()
        ' Reloads the current client's policies with True as the third argument; task selection
        ' passes False.
        UcCallCenterPolice1.LoadPolices(m_FKFicheClient, UserUsed.CodeLangueCourrante, True)
    End Sub

    Public Sub CreationFormClosed()
        TacheAsker1.Freed()
    End Sub

    Public Sub LoadTache(ByVal PKTache As Integer)
        TacheAsker1.LoadSpecifiedTache(PKTache)
    End Sub

    ''' <summary>
    ''' Must be set before PoliceCreated or a task selection, since both read CodeLangueCourrante
    ''' from UserUsed.
    ''' </summary>
    Public WriteOnly Property Users() As cEmployee
        Set(value As cEmployee)
            UserUsed = value
            TacheAsker1.SetUser = UserUsed
        End Set
    End Property

    Private Sub TacheAsker1_GenerateQuestionnaire() Handles TacheAsker1.GenerateQuestionnaire
        RaiseEvent CreateClient()
    End Sub

    Private Sub TacheAsker1_TacheSelected(ByRef sender As TaskInterpreter) Handles TacheAsker1.TacheSelected
        Dim NewFK As Integer = sender.GetFicheClient
        ' Example: with the current key at 12, a task giving 12 reloads nothing, a task giving 0
        ' keeps the list and key unchanged, and a task giving 15 loads client 15's policies and
        ' stores 15.
        If NewFK <> m_FKFicheClient Then
            If NewFK > 0 Then
                UcCallCenterPolice1.LoadPolices(NewFK, UserUsed.CodeLangueCourrante, False)
                m_FKFicheClient = NewFK
            End If
        End If

    End Sub

    Public Sub CleanSolution()

        Me.UcCallCenterPolice1.CleanSolution()
        m_FKFicheClient = 0
        TacheAsker1.CleanSolution()
    End Sub

    Private Sub UcCallCenterPolice1_CreateNewPol(Value As QuestionnaireType) Handles UcCallCenterPolice1.CreateNewPol
        ' Sends the stored key, which is 0 when no client has been loaded.
        RaiseEvent NewPolice(Value, m_FKFicheClient)
    End Sub

    Private Sub UcCallCenterPolice1_PoliceChoosen(ByVal FKPolice As Integer) Handles UcCallCenterPolice1.PoliceChoosen
        RaiseEvent PoliceSelected(m_FKFicheClient, FKPolice)
    End Sub

    Public Event PoliceUnloaded()
    Private Sub TacheAsker1_UnloadPolices() Handles TacheAsker1.UnloadPolices
        UcCallCenterPolice1.CleanSolution()
        ' Setting the key back to 0 means a later task for the same client fails the equality
        ' check and reloads its policies.
        m_FKFicheClient = 0
        RaiseEvent PoliceUnloaded()
    End Sub
End Class
