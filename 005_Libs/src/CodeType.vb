''' <summary>
''' Six row kinds with explicit values running from one to six.
''' </summary>
Public Enum CodeType
       EnteteDeGroupe = 1
       Compte = 2
       SousTotal = 3
       CompteAutonome = 4
       TotalDeGroupe = 5
       CompteBenefice = 6
   End Enum
