' Stand-in for the outside library Cryptor, which is not to be had here: it encrypts and decrypts
' a file with AES, the key derived from a password, with only the members that MassiveRename calls.

Public Class EncryptionWorker
    ''' <summary>Added to the name of an encrypted file, and taken off again by decrypting.</summary>
    Public Const Extension As String = ".enc"
    Private Const Mark As String = "CRYPTOR1"
    Private Shared ReadOnly Magic As Byte() = System.Text.Encoding.ASCII.GetBytes(Mark)
    Private Const SaltSize As Integer = 16
    Private Const IvSize As Integer = 16
    Private Const MacSize As Integer = 32

    Private _password As String
    Private _inputFile As String
    Private _deleteInput As Boolean

    ''' <summary>True encrypts, False decrypts.</summary>
    Public Property Encrypt As Boolean
    Public ReadOnly Property OutputFile As String

    Public Sub Initialise(ByVal password As String)
        _password = password
    End Sub

    ''' <summary>deleteInput: the input file is deleted once the output is written, so the output replaces it.</summary>
    Public Sub SetData(ByVal inputFile As String, ByVal encrypt As Boolean, ByVal deleteInput As Boolean)
        _inputFile = inputFile
        Me.Encrypt = encrypt
        _deleteInput = deleteInput
        If encrypt Then
            _OutputFile = inputFile & Extension
        ElseIf inputFile.EndsWith(Extension, StringComparison.OrdinalIgnoreCase) Then
            _OutputFile = inputFile.Substring(0, inputFile.Length - Extension.Length)
        Else
            _OutputFile = inputFile & ".dec"
        End If
    End Sub

    ''' <summary>
    ''' Writes OutputFile. An encrypted file holds a mark, the salt, the IV, the AES-CBC cipher text
    ''' and an HMAC-SHA256 of all that; decrypting with a wrong password fails before anything is written.
    ''' </summary>
    Public Sub TransformFile()
        If File.Exists(OutputFile) Then Throw New IOException(OutputFile & " exists already.")
        Dim data As Byte() = File.ReadAllBytes(_inputFile)
        File.WriteAllBytes(OutputFile, If(Encrypt, Seal(data), Open(data)))
        If _deleteInput Then File.Delete(_inputFile)
    End Sub

    Private Function Seal(ByVal data As Byte()) As Byte()
        Dim salt(SaltSize - 1) As Byte
        Using rng As New RNGCryptoServiceProvider()
            rng.GetBytes(salt)
        End Using
        Dim key As Byte() = DeriveKey(salt)
        Using aes As Aes = CreateAes(key), body As New MemoryStream()
            aes.GenerateIV()
            body.Write(Magic, 0, Magic.Length)
            body.Write(salt, 0, salt.Length)
            body.Write(aes.IV, 0, aes.IV.Length)
            Dim cipher As Byte() = aes.CreateEncryptor().TransformFinalBlock(data, 0, data.Length)
            body.Write(cipher, 0, cipher.Length)
            Dim mac As Byte() = ComputeMac(key, body.GetBuffer(), CInt(body.Length))
            body.Write(mac, 0, mac.Length)
            Return body.ToArray()
        End Using
    End Function

    Private Function Open(ByVal data As Byte()) As Byte()
        Dim headerSize As Integer = Magic.Length + SaltSize + IvSize
        If data.Length < headerSize + MacSize OrElse System.Text.Encoding.ASCII.GetString(data, 0, Magic.Length) <> Mark Then
            Throw New CryptographicException(_inputFile & " is not an encrypted file.")
        End If
        Dim salt(SaltSize - 1) As Byte
        Array.Copy(data, Magic.Length, salt, 0, SaltSize)
        Dim bodyLength As Integer = data.Length - MacSize
        Dim key As Byte() = DeriveKey(salt)
        Dim mac As Byte() = ComputeMac(key, data, bodyLength)
        Dim differences As Integer = 0
        For i As Integer = 0 To MacSize - 1
            differences = differences Or (mac(i) Xor data(bodyLength + i))
        Next
        If differences <> 0 Then Throw New CryptographicException("Wrong password for " & _inputFile & ".")
        Using aes As Aes = CreateAes(key)
            Dim iv(IvSize - 1) As Byte
            Array.Copy(data, Magic.Length + SaltSize, iv, 0, IvSize)
            aes.IV = iv
            Return aes.CreateDecryptor().TransformFinalBlock(data, headerSize, bodyLength - headerSize)
        End Using
    End Function

    ''' <summary>Bytes 0 to 31 of the derived key are the AES key, 32 to 63 the HMAC key.</summary>
    Private Function DeriveKey(ByVal salt As Byte()) As Byte()
        Using kdf As New Rfc2898DeriveBytes(_password, salt, 10000)
            Return kdf.GetBytes(64)
        End Using
    End Function

    Private Shared Function CreateAes(ByVal key As Byte()) As Aes
        Dim aes As Aes = Aes.Create()
        Dim aesKey(31) As Byte
        Array.Copy(key, aesKey, 32)
        aes.Key = aesKey
        Return aes
    End Function

    Private Shared Function ComputeMac(ByVal key As Byte(), ByVal body As Byte(), ByVal length As Integer) As Byte()
        Dim macKey(31) As Byte
        Array.Copy(key, 32, macKey, 0, 32)
        Using hmac As New HMACSHA256(macKey)
            Return hmac.ComputeHash(body, 0, length)
        End Using
    End Function
End Class
