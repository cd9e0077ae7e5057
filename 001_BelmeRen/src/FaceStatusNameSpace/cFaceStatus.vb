' Holds four status strings, "LOG", "ACTIF", "INACTIF" and "TARIFEXPERT" by default, read through
' cFaceStatus and replaced through its Modify field. SetFaceStatus writes the Friend fields of the
' cFaceStatus passed to its constructor, and through Modify that is the owner itself.
Namespace FaceStatusNameSpace
Public Class cFaceStatus
    ''' <summary>
    ''' Modify is a public field, not read-only, so it can be reassigned to a SetFaceStatus bound to
    ''' a different cFaceStatus.
    ''' </summary>
    Public Modify As New SetFaceStatus(Me)

    Friend m_Log As String = "LOG"
    Public ReadOnly Property Log As String
        Get
            Return m_Log
        End Get
    End Property
    Friend m_Actif As String = "ACTIF"
    Public ReadOnly Property Actif As String
        Get
            Return m_Actif
        End Get
    End Property
    Friend m_Inactif As String = "INACTIF"
    Public ReadOnly Property Inactif As String
        Get
            Return m_Inactif
        End Get
    End Property
    Friend m_TarifExpert As String = "TARIFEXPERT"
    Public ReadOnly Property TarifExpert As String
        Get
            Return m_TarifExpert
        End Get
    End Property


End Class

Public Class SetFaceStatus
    Private m_FaceStatus As cFaceStatus
    Public Sub New(FaceStatus As cFaceStatus)
        m_FaceStatus = FaceStatus
    End Sub
    ''' <summary>
    ''' Each setter stores the value exactly as given, including Nothing or an empty string.
    ''' </summary>
    Public WriteOnly Property TarifExpert As String
        Set(value As String)
            m_FaceStatus.m_TarifExpert = value
        End Set
    End Property
    Public WriteOnly Property Actif As String
        Set(value As String)
            m_FaceStatus.m_Actif = value
        End Set
    End Property
    Public WriteOnly Property Inactif As String
        Set(value As String)
            m_FaceStatus.m_Inactif = value
        End Set
    End Property
    Public WriteOnly Property Log As String
        Set(value As String)
            m_FaceStatus.m_Log = value
        End Set
    End Property
End Class
End Namespace
