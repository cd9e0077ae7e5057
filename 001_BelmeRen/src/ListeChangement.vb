''' <summary>
''' Four members, 0 to 3, choosing the old or new value or date.
''' </summary>
Public Enum ListeChangement
    OldValue
    NewValue
    OldDate
    NewDate
End Enum
