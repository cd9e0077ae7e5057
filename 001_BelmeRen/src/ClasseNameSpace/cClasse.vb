' Keeps three replaceable string codes, starting as "1", "2" and "3". Callers read them through
' cClasse and change them only through its Modify field. SetClasse holds the cClasse that created
' it and writes that instance's Friend fields directly, so a value set through Modify is what the
' matching property of the same instance returns from then on.
Namespace ClasseNameSpace
Public Class cClasse
    Public Modify As New SetClasse(Me)

    Friend m_Auto As String = "1"
    Public ReadOnly Property Auto As String
        Get
            Return m_Auto
        End Get
    End Property
    Friend m_Commercial As String = "2"
    Public ReadOnly Property Commercial As String
        Get
            Return m_Commercial
        End Get
    End Property
    Friend m_Habitation As String = "3"
    Public ReadOnly Property Habitation As String
        Get
            Return m_Habitation
        End Get
    End Property
End Class

Public Class SetClasse
    Private m_Classe As cClasse
    Public Sub New(Classe As cClasse)
        m_Classe = Classe
    End Sub
    Public WriteOnly Property Auto As String
        Set(value As String)
            m_Classe.m_Auto = value
        End Set
    End Property
    Public WriteOnly Property Commercial As String
        Set(value As String)
            m_Classe.m_Commercial = value
        End Set
    End Property
    Public WriteOnly Property Habitation As String
        Set(value As String)
            m_Classe.m_Habitation = value
        End Set
    End Property
End Class
End Namespace
