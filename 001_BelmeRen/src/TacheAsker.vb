''' <summary>
''' Hosts one employee's task views in a split container: assigning SetUser fills the first panel
''' with a ucVirageStart and the second with a ucMineTeamActivite, both given the same user. Their
''' events are relayed outward unchanged. A selected task from either child becomes TacheSelected, a
''' new-client request becomes GenerateQuestionnaire, and a closed task becomes UnloadPolices. Freed
''' and LoadSpecifiedTache pass a key to Free on the first control of the first panel. CleanSolution
''' detaches and disposes everything in that panel and leaves the second panel alone.
''' </summary>
Public Class TacheAsker

#Region "User and user infos"
    Dim user As cEmployee
#End Region


    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Liberates the task space
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Freed()
        If Me.scTacheShower.Panel1.Controls.Count > 0 Then
            ' The first control in this panel is the ucVirageStart added by GetTache.
            CType(Me.scTacheShower.Panel1.Controls(0), ucVirageStart).Free(0)
        End If
    End Sub

    Public WriteOnly Property SetUser As cEmployee
        Set(value As cEmployee)
            ' Each assignment adds another control to each panel. Freed and LoadSpecifiedTache
            ' keep addressing Controls(0), the first one added.
            user = value
            GetTache()
            LoadPersonalTache()
        End Set
    End Property

    Public Sub LoadSpecifiedTache(ByVal FKTache As Integer)
        If Me.scTacheShower.Panel1.Controls.Count > 0 Then
            CType(Me.scTacheShower.Panel1.Controls(0), ucVirageStart).Free(FKTache)
        End If
    End Sub

#Region "Tache"
    Public Event TacheSelected(ByRef sender As TaskInterpreter)
    Public Event GenerateQuestionnaire()
    Public Event UnloadPolices()

    ''' <summary>
    ''' Gets the work from the database when switching from a task to an another and load it
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub GetTache()
        Dim selection = New ucVirageStart
        selection.SetUser = user
        selection.LoadTextValues(My.Resources.NavigHead, My.Resources.Activity, My.Resources.GiveBack, My.Resources.Delay, My.Resources.Nouveaux, My.Resources.Completer, My.Resources.LoadActivity)
        selection.Dock = DockStyle.Fill
        Me.scTacheShower.Panel1.Controls.Add(selection)
        ' CleanSolution removes these same three handlers before it disposes the control.
        AddHandler selection.TacheSelected, AddressOf TaskInterpreter_GotFocus
        AddHandler selection.NewClient, AddressOf GetFCQuestionnaire
        AddHandler selection.TaskClosed, AddressOf TaskClosed
    End Sub

    ''' <summary>
    ''' Loads all personnal work
    ''' </summary>
    ''' <remarks>Gets user personnal work</remarks>
    Private Sub LoadPersonalTache()
        Dim usTache = New ucMineTeamActivite
        usTache.SetUser = user
        usTache.Dock = DockStyle.Fill
        ' Selections from the personal list reach the same relay as selections from the first
        ' panel.
        AddHandler usTache.Activityed, AddressOf TaskInterpreter_GotFocus
        Me.scTacheShower.Panel2.Controls.Add(usTache)
    End Sub
#End Region


    Private Sub TaskClosed()
        RaiseEvent UnloadPolices()
    End Sub

#Region "Task interpreter"
    ''' <summary>
    ''' Raise an event when a control is asking the user
    ''' </summary>
    ''' <param name="sender">TaskInterpreter</param>
    ''' <remarks></remarks>
    Private Sub TaskInterpreter_GotFocus(ByRef sender As TaskInterpreter)
        RaiseEvent TacheSelected(sender)
    End Sub
#End Region

#Region "Questionnaire"
    ''' <summary>
    ''' Generate a questionnaire
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub GetFCQuestionnaire()
        RaiseEvent GenerateQuestionnaire()
    End Sub
#End Region


    ''' <summary>
    ''' Cleans the solution
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub CleanSolution()
        If Me.scTacheShower.Panel1.Controls.Count > 0 Then
            ' The controls are copied out before Clear so that each one can still be unhooked and
            ' disposed. The upper bound Count - 1 gives an array of exactly Count slots.
            Dim removed(Me.scTacheShower.Panel1.Controls.Count - 1) As Control
            Me.scTacheShower.Panel1.Controls.CopyTo(removed, 0)
            Me.scTacheShower.Panel1.Controls.Clear()
            For Each ctrl As Control In removed
                Dim selection = TryCast(ctrl, ucVirageStart)
                If selection IsNot Nothing Then
                    RemoveHandler selection.TacheSelected, AddressOf TaskInterpreter_GotFocus
                    RemoveHandler selection.NewClient, AddressOf GetFCQuestionnaire
                    RemoveHandler selection.TaskClosed, AddressOf TaskClosed
                End If
                ' Clear only detaches the controls from the panel; Dispose releases them.
                ctrl.Dispose()
            Next
        End If
    End Sub
End Class
