Imports System.Security.Cryptography
Imports System.IO
Imports System.Text

''' <summary>
''' Decrypt undoes Encrypt only when passphrase, salt, hash name, iterations, IV and key size are
''' all the same. The ciphertext is the UTF-8 length rounded up to the next multiple of 16 bytes,
''' always growing by at least one byte, then base64. An empty string gives 16 bytes, or 24
''' characters; 16 bytes of text give 32 bytes, or 44 characters.
''' </summary>
Module encyption
    ''' <summary>
    ''' Both functions are Shared and keep no state between calls.
    ''' </summary>
    Public Class RijndaelSimple
        ''' <summary>
        ''' Encrypts specified plaintext using Rijndael symmetric key algorithm and returns a base64-encoded result.
        ''' </summary>
        ''' <param name="plainText">Plaintext value to be encrypted. Plain text is assumed to be in UTF8 encoding.</param>
        ''' <param name="passPhrase">Passphrase from which a pseudo-random password will be derived.</param>
        ''' <param name="saltValue">Salt value used in the password derivation.</param>
        ''' <param name="hashAlgorithm">The hash algorithm to be used for password derivation. Possible values:
        ''' <list type="bullet">
        ''' <item>MD5</item>
        ''' <item>SHA1</item>
        ''' </list>
        ''' </param>
        ''' <param name="passwordIterations">Number of iterations used to generate one-time password. See the documentation for the PasswordDeriveBytes class for more details.</param>
        ''' <param name="initVector">Initialization vector (or IV). This value is required to encrypt the first block of plaintext data. It must be exactly 16 ASCII characters long.</param>
        ''' <param name="keySize">Size of the symmetric key (in bits). Possible values:
        ''' <list type="bullet">
        ''' <item>128 bits</item>
        ''' <item>192 bits</item>
        ''' <item>256 bits</item>
        ''' </list>
        ''' </param>
        ''' <returns>Encrypted value formatted as a base64-encoded string.</returns>
        Public Shared Function Encrypt(ByVal plainText As String, ByVal passPhrase As String, ByVal saltValue As String, ByVal hashAlgorithm As String, ByVal passwordIterations As Integer, ByVal initVector As String, ByVal keySize As Integer) As String
            ' Convert strings defining encryption key characteristics into byte arrays. 
            Dim initVectorBytes() As Byte = Encoding.ASCII.GetBytes(initVector)
            ' Salt and IV go through ASCII encoding, which turns every non-ASCII character into
            ' '?', so two values differing only there derive the same bytes. With the default
            ' 128-bit block the IV must come to exactly 16 bytes, or CreateEncryptor throws. Key
            ' bytes are keySize / 8, e.g. 256 gives 32; RijndaelManaged accepts only 16, 24 or 32.
            ' Key and IV depend only on the parameters, so the same plaintext always gives the
            ' same ciphertext.
            Dim saltValueBytes() As Byte = Encoding.ASCII.GetBytes(saltValue)
            ' Convert our plaintext into a byte array. 
            ' Let us assume that plaintext contains UTF8-encoded characters.
            Dim plainTextBytes() As Byte = Encoding.UTF8.GetBytes(plainText)
            ' First, we must create a password, from which the key will be derived. 
            ' This password will be generated from the specified passphrase and salt value. 
            ' The password will be created using the specified hash algorithm.
            ' Password creation can be done in several iterations.
            Dim password As PasswordDeriveBytes = New PasswordDeriveBytes(passPhrase, saltValueBytes, hashAlgorithm, passwordIterations)
            ' Use the password to generate pseudo-random bytes for the encryption 
            ' key. Specify the size of the key in bytes (instead of bits). 
            Dim keyBytes() As Byte = password.GetBytes(CInt(keySize / 8))
            ' Create uninitialized Rijndael encryption object. 
            Dim symmetricKey As RijndaelManaged = New RijndaelManaged()
            ' It is reasonable to set encryption mode to Cipher Block Chaining 
            ' (CBC). Use default options for other symmetric key parameters. 
            symmetricKey.Mode = CipherMode.CBC
            ' Generate encryptor from the existing key bytes and initialization  
            ' vector. Key size will be defined based on the number of the key  
            ' bytes. 
            Dim encryptor As ICryptoTransform = symmetricKey.CreateEncryptor(keyBytes, initVectorBytes)
            ' Define memory stream which will be used to hold encrypted data. 
            Dim memoryStream As MemoryStream = New MemoryStream()
            ' Define cryptographic stream (always use Write mode for encryption). 
            Dim cryptoStream As CryptoStream = New CryptoStream(memoryStream, encryptor, CryptoStreamMode.Write)
            ' Start encrypting. 
            cryptoStream.Write(plainTextBytes, 0, plainTextBytes.Length)
            ' Finish encrypting. 
            cryptoStream.FlushFinalBlock()
            ' Convert our encrypted data from a memory stream into a byte array. 
            Dim cipherTextBytes() As Byte = memoryStream.ToArray()
            ' Close both streams. 
            memoryStream.Close()
            ' The ciphertext was already copied out by ToArray after FlushFinalBlock, so the
            ' closes that follow cannot change the result.
            cryptoStream.Close()
            ' Convert encrypted data into a base64-encoded string. 
            Dim cipherText As String = Convert.ToBase64String(cipherTextBytes)
            ' Return encrypted string. 
            Encrypt = cipherText
        End Function
        ''' <summary>
        ''' Decrypts specified ciphertext using Rijndael symmetric key algorithm. 
        ''' </summary>
        ''' <param name="cipherText">Base64-formatted ciphertext value.</param>
        ''' <param name="passPhrase">Passphrase from which a pseudo-random password will be derived.</param>
        ''' <param name="saltValue">Salt value used in the password derivation.</param>
        ''' <param name="hashAlgorithm">The hash algorithm to be used for password derivation. Possible values:
        ''' <list type="bullet">
        ''' <item>MD5</item>
        ''' <item>SHA1</item>
        ''' </list>
        ''' </param>
        ''' <param name="passwordIterations">Number of iterations used to generate one-time password. See the documentation for the PasswordDeriveBytes class for more details.</param>
        ''' <param name="initVector">Initialization vector (or IV). This value is required to encrypt the first block of plaintext data. It must be exactly 16 ASCII characters long.</param>
        ''' <param name="keySize">Size of the symmetric key (in bits). Possible values:
        ''' <list type="bullet">
        ''' <item>128 bits</item>
        ''' <item>192 bits</item>
        ''' <item>256 bits</item>
        ''' </list>
        ''' </param>
        ''' <returns>Decrypted string value.</returns>
        ''' <remarks>Most of the logic in this function is similar to the Encrypt 
        ''' logic. In order for decryption to work, all parameters of this function
        '''   except cipherText value must match the corresponding parameters of the  
        ''' Encrypt function which was called to generate the 
        ''' ciphertext.</remarks>
        Public Shared Function Decrypt(ByVal cipherText As String, ByVal passPhrase As String, ByVal saltValue As String, ByVal hashAlgorithm As String, ByVal passwordIterations As Integer, ByVal initVector As String, ByVal keySize As Integer) As String
            ' Convert strings defining encryption key characteristics into byte 
            ' arrays. Let us assume that strings only contain ASCII codes. 
            ' If strings include Unicode characters, use Unicode, UTF7, or UTF8 
            ' encoding. 
            Dim initVectorBytes() As Byte = Encoding.ASCII.GetBytes(initVector)

            ' Convert.FromBase64String throws FormatException on text that is not valid base64.
            ' With the default PKCS7 padding, mismatched parameters usually make the read throw
            ' CryptographicException rather than return wrong text.
            Dim saltValueBytes() As Byte = Encoding.ASCII.GetBytes(saltValue)
            ' Convert our ciphertext into a byte array. 
            Dim cipherTextBytes() As Byte = Convert.FromBase64String(cipherText)
            ' First, we must create a password, from which the key will be 
            ' derived. This password will be generated from the specified 
            ' passphrase and salt value. The password will be created using 
            ' the specified hash algorithm. Password creation can be done in 
            ' several iterations. 
            Dim password As PasswordDeriveBytes = New PasswordDeriveBytes(passPhrase, saltValueBytes, hashAlgorithm, passwordIterations)
            ' Use the password to generate pseudo-random bytes for the encryption 
            ' key. Specify the size of the key in bytes (instead of bits). 
            Dim keyBytes() As Byte = password.GetBytes(CInt(keySize / 8))
            ' Create uninitialized Rijndael encryption object. 
            Dim symmetricKey As RijndaelManaged = New RijndaelManaged()
            ' It is reasonable to set encryption mode to Cipher Block Chaining 
            ' (CBC). Use default options for other symmetric key parameters. 
            symmetricKey.Mode = CipherMode.CBC
            ' Generate decryptor from the existing key bytes and initialization  
            ' vector. Key size will be defined based on the number of the key  
            ' bytes. 
            Dim decryptor As ICryptoTransform = symmetricKey.CreateDecryptor(keyBytes, initVectorBytes)
            ' Define memory stream which will be used to hold encrypted data. 
            Dim memoryStream As MemoryStream = New MemoryStream(cipherTextBytes)
            ' Define cryptographic stream (always use Read mode for decryption). 
            Dim cryptoStream As CryptoStream = New CryptoStream(memoryStream, decryptor, CryptoStreamMode.Read)
            ' Since at this point we don't know what the size of decrypted data 
            ' will be, allocate the buffer long enough to hold ciphertext; 
            ' plaintext is never longer than ciphertext. 
            Dim plainTextBytes(cipherTextBytes.Length) As Byte
            ' Start decrypting. A read may return fewer bytes than asked for, so it is repeated
            ' until the stream ends.
            Dim decryptedByteCount As Integer = 0
            Dim readCount As Integer
            Do
                readCount = cryptoStream.Read(plainTextBytes, decryptedByteCount, plainTextBytes.Length - decryptedByteCount)
                decryptedByteCount += readCount
            Loop While readCount > 0
            ' Close both streams. 
            memoryStream.Close()
            ' Bytes past decryptedByteCount are never decoded, since only that many are passed to
            ' GetString below.
            cryptoStream.Close()
            ' Convert decrypted data into a string.  
            ' Let us assume that the original plaintext string was UTF8-encoded. 
            Dim plainText As String = Encoding.UTF8.GetString(plainTextBytes, 0, decryptedByteCount)
            ' Return decrypted string. 
            Decrypt = plainText
        End Function
    End Class
End Module
