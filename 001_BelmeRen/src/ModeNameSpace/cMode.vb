Namespace ModeNameSpace
''' <summary>
''' Mode codes as strings, "1" for Agence and "2" for Direct. Modify edits this same instance.
''' </summary>
Public Class cMode
    Public Modify As New SetMode(Me)

    ''' <summary>
    ''' Friend rather than Private so SetMode, in the same assembly, can assign it while the public
    ''' property stays read-only.
    ''' </summary>
    Friend m_Agence As String = "1"
    Public ReadOnly Property Agence As String
        Get
            Return m_Agence
        End Get
    End Property
    Friend m_Direct As String = "2"
    Public ReadOnly Property Direct As String
        Get
            Return m_Direct
        End Get
    End Property
End Class

''' <summary>
''' Write-only counterpart of cMode: it holds no codes itself and forwards each assignment to the
''' instance given to its constructor.
''' </summary>
Public Class SetMode
    Private m_Mode As cMode
    Public Sub New(Mode As cMode)
        m_Mode = Mode
    End Sub
    Public WriteOnly Property Agence As String
        Set(value As String)
            ' Takes effect at once for anyone reading Agence from that cMode.
            m_Mode.m_Agence = value
        End Set
    End Property
    Public WriteOnly Property Direct As String
        Set(value As String)
            m_Mode.m_Direct = value
        End Set
    End Property
End Class
End Namespace
