''' <summary>Permet d'identifier le cipher pour le decrypter.</summary>
Public Enum KeyCipher
    ''' <summary>
    ''' Values start at 0, so a default KeyCipher is Yes.
    ''' </summary>
    Yes = 0
    No = 1
    Toaster = 2
    Dole = 3
    IT = 4
End Enum
