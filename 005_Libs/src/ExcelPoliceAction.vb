''' <summary>
''' Two actions: Cotation has value zero and Proposition has one.
''' </summary>
Public Enum ExcelPoliceAction
       Cotation
       Proposition
   End Enum
