' Holds six integer policy state codes, read through cPoliceEtat and changed through its Modify
' field. The SetPoliceEtat behind Modify writes the owner's Friend fields directly. Defaults run
' from 2 to 6, and no code starts at 1.
Namespace PoliceEtatNemaSpace
Public Class cPoliceEtat
    ''' <summary>
    ''' Bound to this instance, so values set here affect only this cPoliceEtat.
    ''' </summary>
    Public Modify As New SetPoliceEtat(Me)

    Friend m_Annul As Integer = 2
    Public ReadOnly Property Annul As Integer
        Get
            Return m_Annul
        End Get
    End Property
    Friend m_NewPolice As Integer = 3
    Public ReadOnly Property NewPolice As Integer
        Get
            Return m_NewPolice
        End Get
    End Property
    Friend m_Renew As Integer = 4
    Public ReadOnly Property Renew As Integer
        Get
            Return m_Renew
        End Get
    End Property
    Friend m_NewQuote As Integer = 5
    Public ReadOnly Property NewQuote As Integer
        Get
            Return m_NewQuote
        End Get
    End Property
    Friend m_NewProp As Integer = 6
    Public ReadOnly Property NewProp As Integer
        Get
            Return m_NewProp
        End Get
    End Property
    ''' <summary>
    ''' Integration starts at 3, the same as NewPolice, so a state of 3 matches both. SetPoliceEtat
    ''' has no Integration setter, so setting NewPolice through Modify leaves Integration at 3.
    ''' </summary>
    Friend m_Integration As Integer = 3
    Public ReadOnly Property Integration As Integer
        Get
            Return m_Integration
        End Get
    End Property

End Class

''' <summary>
''' Setters exist for five of the six codes; Integration can be changed only by assigning
''' m_Integration from within the assembly.
''' </summary>
Public Class SetPoliceEtat
    Private m_PoliceEtatData As cPoliceEtat
    Public Sub New(PoliceEtatData As cPoliceEtat)
        m_PoliceEtatData = PoliceEtatData
    End Sub
    Public WriteOnly Property NewQuote As Integer
        Set(value As Integer)
            m_PoliceEtatData.m_NewQuote = value
        End Set
    End Property
    Public WriteOnly Property NewProp As Integer
        Set(value As Integer)
            m_PoliceEtatData.m_NewProp = value
        End Set
    End Property
    Public WriteOnly Property Annul As Integer
        Set(value As Integer)
            m_PoliceEtatData.m_Annul = value
        End Set
    End Property
    Public WriteOnly Property NewPolice As Integer
        Set(value As Integer)
            m_PoliceEtatData.m_NewPolice = value
        End Set
    End Property
    Public WriteOnly Property Renew As Integer
        Set(value As Integer)
            m_PoliceEtatData.m_Renew = value
        End Set
    End Property

End Class
End Namespace
