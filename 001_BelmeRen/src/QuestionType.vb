''' <summary>
''' Values are explicit and leave gaps: 26 to 28 and 32 to 35 are unused.
''' </summary>
Public Enum QuestionType
    ''' <summary>
    ''' No member has the value 0, so a QuestionType variable left at its default of 0 matches no
    ''' named member.
    ''' </summary>
    RadioButtonList = 1
    CheckBoxList = 2
    DropDownList = 3
    TextBox = 4
    MultilineTextBox = 5
    NumericTextBox = 6
    DateTextBox = 7
    Classes = 8
    Categories = 9
    Cies = 10
    Mode = 11
    Proffession = 12
    Genre = 13
    CodeCategorie = 14
    RelationIndividue = 15
    LstSalutation = 16
    LstStatut = 17
    LstStatusPolice = 18
    LstCreanciers = 19
    Antivol = 20
    Langues = 21
    Cabinets = 22
    Modules = 23
    Refereces = 24
    Producteur = 25
    Tache = 29
    Ville = 30
    Employers = 31
    UserControlVilles = 36
    Majuscule = 37
    Sexe = 38
    Quotation = 39
    ''' <summary>
    ''' Each member's number is written out, so reordering these lines changes no value, and a new
    ''' member must take a number not already used.
    ''' </summary>
    ExistingClient = 40
End Enum
