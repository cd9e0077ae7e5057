''' <summary>
''' Two kinds: Auto has value zero and Habit has one.
''' </summary>
Public Enum TypePoliceCQ
       Auto
       Habit
   End Enum
