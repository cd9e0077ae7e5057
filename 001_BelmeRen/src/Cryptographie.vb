Imports System.IO
Imports System.Security
Imports System.Security.Cryptography
Imports System.Text

''' <summary>
''' Turns text into either reversible ciphertext or one-way digests, chosen by the EncryptionType
''' passed to Cipher. The reversible path derives a key and IV from PublicKey with
''' Rfc2898DeriveBytes, salted by the Unicode bytes of PrivateKey. It encrypts the UTF-16 text and
''' returns Base64. Decipher repeats the same derivation with the instance's PublicKey, so a value
''' only comes back when PublicKey matches the one used to cipher it. The hash paths return MD5 as
''' lowercase hex or SHA-512 as Base64, optionally prefixed with PublicKey and PrivateKey. PublicKey
''' is the only instance state, and Dispose clears it.
''' </summary>
Public Class Cryptographie
    Implements IDisposable

#Region "Key"

    ''' <summary>
    ''' Cette clef ne devra pas être modifiée. En la modifiant il ne sera plus possible de décrypter les valeurs cryptées précédemment
    ''' </summary>
    Private Const PrivateKey As String = "PRIVATE_KEY_PLACEHOLDER"

    ''' <summary>
    ''' Password for key derivation and prefix for the keyed hashes; changing it, like changing
    ''' PrivateKey, means earlier ciphertexts no longer decipher and keyed hashes no longer match.
    ''' </summary>
    Public Property PublicKey As String

#End Region

#Region "Constructors"

    ''' <summary>
    ''' Takes PublicKey from the "PublicKey" setting; value starts empty so there is a starting
    ''' value when the lookup finds nothing.
    ''' </summary>
    Public Sub New()
        Dim value As String = String.Empty
        g_Settings.TryGetValue("PublicKey", value)
        Me.PublicKey = value
    End Sub

    Public Sub New(ByVal publicKey As String)
        Me.PublicKey = publicKey
    End Sub

#End Region

#Region "Public"

    Public Function Cipher(ByVal text As String, ByVal providedEncryptionType As EncryptionType) As String
        'Si le cryptage est de type asynchrone
        'On se base sur les deux clés pour crypter la valeur
        'Sinon la valeur retournée sera toujours identique
        Dim cryptedString As String = String.Empty
        ' Only Synchronous can be reversed through Decipher; the Md5 and Sha512 cases are one-way
        ' but repeatable, so their output is compared, not decoded. Any other enum value leaves
        ' the result empty.
        Select Case providedEncryptionType
            Case EncryptionType.Synchronous
                cryptedString = Me.CipherAsych(Me.PublicKey, text)
            Case EncryptionType.Md5
                cryptedString = Me.Md5Hash(text)
            Case EncryptionType.Md5WithKey
                ' Prefixing both keys makes the same text hash differently under another
                ' PublicKey; with PublicKey "A" and text "x", the hashed string is "A" &
                ' PrivateKey & "x".
                cryptedString = Me.Md5Hash(Me.PublicKey & PrivateKey & text)
            Case EncryptionType.Sha512
                cryptedString = Me.Sha2Hash(text)
            Case EncryptionType.Sha512WithKey
                cryptedString = Me.Sha2Hash(Me.PublicKey & PrivateKey & text)
        End Select
        Return cryptedString
    End Function

    ''' <summary>
    ''' Returns Nothing for null or empty input; text must be Base64 produced by Cipher with
    ''' Synchronous under the same PublicKey, otherwise decoding or decryption throws.
    ''' </summary>
    Public Function Decipher(ByVal text As String) As String
        Return Me.Decipher(Me.PublicKey, text)
    End Function

#End Region

#Region "Friend"

    Private Function CipherAsych(ByVal publicKey As String, ByVal text As String) As String
        Dim cryptedString As String
        Dim rfc2898DeriveBytes As Rfc2898DeriveBytes = New Rfc2898DeriveBytes(publicKey, Encoding.Unicode.GetBytes(PrivateKey))
        Dim rijndaelManaged As RijndaelManaged = New RijndaelManaged()
        Dim numArray2 As Byte() 'Tableau de bytes
        Dim numArray3 As Byte()
        ' Key then IV are read in that order from one derivation stream; with the default sizes,
        ' KeySize 256 >> 3 gives 32 bytes and BlockSize 128 >> 3 gives 16 bytes. Decipher reads
        ' them in the same order and sizes to rebuild the same pair.
        numArray2 = rfc2898DeriveBytes.GetBytes(rijndaelManaged.KeySize >> 3)
        numArray3 = rfc2898DeriveBytes.GetBytes(rijndaelManaged.BlockSize >> 3)

        Dim transform As ICryptoTransform = rijndaelManaged.CreateEncryptor(numArray2, numArray3)
        Using memoryStream As MemoryStream = New MemoryStream()
            Using cryptoStream = New CryptoStream(memoryStream, transform, CryptoStreamMode.Write)
                Using streamWriter = New StreamWriter(cryptoStream, Encoding.Unicode)
                    streamWriter.Write(text)
                End Using
            End Using

            ' Read only after the writer and CryptoStream are closed, because closing them flushes
            ' the final padded block; ToArray still works on a closed MemoryStream.
            cryptedString = Convert.ToBase64String(memoryStream.ToArray())
        End Using
        Return cryptedString
    End Function

    Private Function Decipher(ByVal publicKey As String, ByVal text As String) As String
        Dim decipheredString As String = Nothing
        If Not String.IsNullOrEmpty(text) Then
            Dim rfc2898DeriveBytes As Rfc2898DeriveBytes = New Rfc2898DeriveBytes(publicKey, Encoding.Unicode.GetBytes(PrivateKey))
            Dim symmetricAlgorithm As SymmetricAlgorithm = New AesManaged()
            Dim numArray2 As Byte()
            Dim numArray3 As Byte()
            numArray2 = rfc2898DeriveBytes.GetBytes(symmetricAlgorithm.KeySize >> 3)
            numArray3 = rfc2898DeriveBytes.GetBytes(symmetricAlgorithm.BlockSize >> 3)

            Dim transform As ICryptoTransform = symmetricAlgorithm.CreateDecryptor(numArray2, numArray3)
            Using memoryStream = New MemoryStream(Convert.FromBase64String(text))
                Using cryptoStream = New CryptoStream(memoryStream, transform, CryptoStreamMode.Read)
                    ' Unicode must match the encoding Cipher writes with, or the bytes decode into
                    ' the wrong characters.
                    Using streamReader = New StreamReader(cryptoStream, Encoding.Unicode)
                        decipheredString = streamReader.ReadToEnd()
                    End Using
                End Using
            End Using
        End If
        Return decipheredString
    End Function

    Private Function Md5Hash(ByVal text As String) As String
        Dim result As String = String.Empty
        Using md5Provider As MD5 = MD5.Create()
            result = GetMd5Hash(md5Provider, text)
        End Using
        Return result
    End Function

    Private Function GetMd5Hash(ByVal md5Hash As MD5, ByVal input As String) As String
        Dim MD5Data As Byte() = md5Hash.ComputeHash(Encoding.UTF8.GetBytes(input))
        Dim MD5Singleton As StringBuilder = New StringBuilder()
        For index = 0 To MD5Data.Length - 1
            ' Each byte becomes two lowercase hex digits, so the 16-byte digest gives a
            ' 32-character string.
            MD5Singleton.Append(MD5Data(index).ToString("x2"))
        Next
        Return MD5Singleton.ToString()
    End Function

    Private Function Sha2Hash(text As String) As String
        Dim sha As New SHA512Managed()
        Dim data = System.Text.Encoding.UTF8.GetBytes(String.Concat(text))
        Dim hash1 As Byte() = sha.ComputeHash(data)
        sha.Clear()
        ' The 64-byte SHA-512 digest becomes an 88-character Base64 string, so its format differs
        ' from the hex MD5 output in both length and alphabet.
        Return Convert.ToBase64String(hash1)
    End Function
#End Region

#Region "IDisposable Support"
    ''' <summary>
    ''' Clears only PublicKey; no key remains for later Cipher or Decipher calls on this instance.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        PublicKey = Nothing
    End Sub
#End Region
End Class
