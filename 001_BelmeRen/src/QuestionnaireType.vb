''' <summary>
''' Questionnaire kinds with explicit values 1 to 7, FicheClientExisting last.
''' </summary>
Public Enum QuestionnaireType
    FicheClient = 1
    PoliceAuto = 2
    PoliceHabi = 3
    Sinistre = 4
    Autre = 5
    PoliceCommercial = 6
    FicheClientExisting = 7
End Enum
