''' <summary>
''' Value pair of start and end dates, filled by GetAnneeFiscale.
''' </summary>
Public Structure AnneeFiscale
    Public Debut As DateTime
    Public Fin As DateTime
End Structure
