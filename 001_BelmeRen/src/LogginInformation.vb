''' <summary>
''' Holds optional context IDs that EvenementTemporel turns into event columns, plus the open event
''' ID and an open/close logging flag. Initialize(information) copies most fields from another
''' instance but not ModuleID or LogOpenCloseEvent. It then calls Initialize(), which marks the
''' object initialized and assigns a new empty PoliceIDs list, so after either call PoliceIDs is
''' empty.
''' </summary>
Public Class LogginInformation

    Public Sub New()
        PoliceIDs = New List(Of Integer)
    End Sub

#Region "Properties"

    Public Property SuccursaleID As Integer?
    Public Property ParentLogginID As Long?
    Public Property ClientID As Integer?
    Public Property PoliceIDs As New List(Of Integer)
    Public Property FicheClientID As Integer?
    Public Property ModuleID As Integer?
    Public Property TacheID As Integer?
    Public Property OpenEventID As Long = 0
    Public Property LogOpenCloseEvent As Boolean = True
    Public Property ReportSelectionChoice As String
    Private _initialized As Boolean

    Public ReadOnly Property Initialized As Boolean
        Get
            Return _initialized
        End Get
    End Property

    Public Sub Initialize(information As LogginInformation)
        ClientID = information.ClientID
        FicheClientID = information.FicheClientID
        OpenEventID = information.OpenEventID
        ParentLogginID = information.ParentLogginID
        PoliceIDs = information.PoliceIDs
        ReportSelectionChoice = information.ReportSelectionChoice
        SuccursaleID = information.SuccursaleID
        TacheID = information.TacheID

        Initialize()
    End Sub

    Public Sub Initialize()
        _initialized = True
        PoliceIDs = New List(Of Integer)
    End Sub
#End Region

End Class
