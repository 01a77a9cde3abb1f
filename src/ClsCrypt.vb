Imports System.Security.Cryptography
Imports System.IO
Imports System.Text

Public Class ClsCrypt
    ''' <summary>
    ''' The one TripleDES provider shared by EncryptString and DecryptString. Its Key and IV are set
    ''' once in the constructor, so text encrypted by one instance decrypts only with an instance
    ''' built from the same key string.
    ''' </summary>
    Private TripleDes As TripleDESCryptoServiceProvider

    ''' <summary>
    ''' Hashes the UTF-16 bytes of key with SHA-1, which gives 20 bytes. ReDim Preserve then resizes
    ''' the result to length bytes. For a 24-byte TripleDES key it keeps all 20 hash bytes and
    ''' appends 4 zero bytes. For an 8-byte block it keeps only the first 8.
    ''' </summary>
    Private Function TruncateHash(ByVal key As String, _
        ByVal length As Integer) As Byte()
        Dim sha1 As New SHA1CryptoServiceProvider

        ' Hash the key.
        Dim keyBytes() As Byte = _
            System.Text.Encoding.Unicode.GetBytes(key)
        Dim hash() As Byte = sha1.ComputeHash(keyBytes)

        ' Truncate or pad the hash.
        ReDim Preserve hash(length - 1)
        Return hash
    End Function


    Sub New(ByVal key As String)
        ' Initialize the crypto provider.
        TripleDes = New TripleDESCryptoServiceProvider
        TripleDes.Key = TruncateHash(key, TripleDes.KeySize \ 8)
        ' The IV comes from a constant input rather than from key, so every instance gets the same
        ' IV whatever key it was given.
        TripleDes.IV = TruncateHash("", TripleDes.BlockSize \ 8)

    End Sub

    ''' <summary>
    ''' Text is encoded as UTF-16 before encryption, and DecryptString decodes with the same
    ''' encoding, so the two must change together. FlushFinalBlock writes the padded last block.
    ''' Without it, ms.ToArray would lack the final block. Base64 keeps the result as plain text for
    ''' the INI file.
    ''' </summary>
    Public Function EncryptString(ByVal Mytext As String) As String
        ' Encrypt the text.
        Dim plaintextBytes() As Byte = _
            System.Text.Encoding.Unicode.GetBytes(Mytext)
        Dim ms As New _
            MemoryStream
        Dim encStream As New CryptoStream(ms, _
            TripleDes.CreateEncryptor(), _
            CryptoStreamMode.Write)
        encStream.Write(plaintextBytes, 0, plaintextBytes.Length)
        encStream.FlushFinalBlock()

        ' Return the encrypted data into a string.
        Return Convert.ToBase64String(ms.ToArray)

    End Function

    ''' <summary>
    ''' Reverses EncryptString. Input that is not Base64 throws FormatException, and a wrong key or
    ''' corrupted data throws from FlushFinalBlock. The ClsDBConfig readers catch both and return
    ''' "".
    ''' </summary>
    Public Function DecryptString(ByVal Mytext As String) As String
        ' Decrypt the bytes.
        Dim encryptedBytes() As Byte = _
            Convert.FromBase64String(Mytext)
        Dim ms As New MemoryStream
        Dim decStream As New CryptoStream(ms, _
            TripleDes.CreateDecryptor(), _
            CryptoStreamMode.Write)
        decStream.Write(encryptedBytes, 0, encryptedBytes.Length)
        decStream.FlushFinalBlock()

        ' Return the decrypted data into a string.
        Return System.Text.Encoding.Unicode.GetString(ms.ToArray)


    End Function


End Class
