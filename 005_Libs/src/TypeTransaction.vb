''' <summary>
''' Explicit values 1 to 3; the default 0 matches no transaction type.
''' </summary>
Public Enum TypeTransaction
    C = 1 'Cotation
    N = 2 'Nouveau
    RSA = 3 'Renouvellement sans aggravation
End Enum
