''' <summary>
''' Implementers expose a read-write Boolean TabOnEnter property.
''' </summary>
Public Interface ITabOnEnterPossible
    Property TabOnEnter As Boolean
End Interface
