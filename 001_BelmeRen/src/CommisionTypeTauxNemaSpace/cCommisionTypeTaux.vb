' Holds five integer codes, 1 to 5 by default, one for each kind of policy operation. Callers read
' them through cCommisionTypeTaux and change them through its Modify field. SetCommisionTypeTaux
' is built with the owning instance and assigns its Friend fields directly, so changes stay per
' instance and two cCommisionTypeTaux objects keep separate values.
Namespace CommisionTypeTauxNemaSpace
Public Class cCommisionTypeTaux
    ''' <summary>
    ''' Initialized with Me while the object is built, so the setter reached through Modify writes
    ''' this same instance.
    ''' </summary>
    Public Modify As New SetCommisionTypeTaux(Me)

    Friend m_NewPolice As Integer = 1
    Public ReadOnly Property NewPolice As Integer
        Get
            Return m_NewPolice
        End Get
    End Property
    Friend m_RenewPolice As Integer = 2
    Public ReadOnly Property RenewPolice As Integer
        Get
            Return m_RenewPolice
        End Get
    End Property
    Friend m_AvenentPolice As Integer = 3
    Public ReadOnly Property AvenentPolice As Integer
        Get
            Return m_AvenentPolice
        End Get
    End Property
    Friend m_CancelPolice As Integer = 4
    Public ReadOnly Property CancelPolice As Integer
        Get
            Return m_CancelPolice
        End Get
    End Property

    Friend m_MovePolice As Integer = 5
    Public ReadOnly Property MovePolice As Integer
        Get
            Return m_MovePolice
        End Get
    End Property

End Class

''' <summary>
''' No setter checks its value, so duplicates are possible: setting RenewPolice to 1 leaves
''' NewPolice and RenewPolice equal, and a comparison against either code then matches both.
''' </summary>
Public Class SetCommisionTypeTaux
    Private m_TypeTauxData As cCommisionTypeTaux
    Public Sub New(TypeTauxData As cCommisionTypeTaux)
        m_TypeTauxData = TypeTauxData
    End Sub
    Public WriteOnly Property NewPolice As Integer
        Set(value As Integer)
            m_TypeTauxData.m_NewPolice = value
        End Set
    End Property
    Public WriteOnly Property RenewPolice As Integer
        Set(value As Integer)
            m_TypeTauxData.m_RenewPolice = value
        End Set
    End Property
    Public WriteOnly Property AvenentPolice As Integer
        Set(value As Integer)
            m_TypeTauxData.m_AvenentPolice = value
        End Set
    End Property
    Public WriteOnly Property CancelPolice As Integer
        Set(value As Integer)
            m_TypeTauxData.m_CancelPolice = value
        End Set
    End Property
    Public WriteOnly Property MovePolice As Integer
        Set(value As Integer)
            m_TypeTauxData.m_MovePolice = value
        End Set
    End Property

End Class
End Namespace
