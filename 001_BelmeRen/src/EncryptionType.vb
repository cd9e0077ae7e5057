''' <summary>
''' Encryption or hash choices numbered 1 to 5, each keyed variant following its plain one.
''' </summary>
Public Enum EncryptionType
    Synchronous = 1
    Md5 = 2
    Md5WithKey = 3
    Sha512 = 4
    Sha512WithKey = 5
End Enum
