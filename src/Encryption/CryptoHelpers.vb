' Wraps Triple DES so text can be encrypted to and decrypted from Base64. The constructor derives
' the key by hashing the passphrase with SHA-1 and cutting the hash to the provider's key length.
' Because of this, Encrypt and Decrypt round-trip only with instances built from the same
' passphrase. Text is converted with UTF-16 (Encoding.Unicode) on both sides.
Imports System.IO
Imports System.Text
Imports System.Security.Cryptography


Namespace Encryption
Module CryptoHelpers
    Public NotInheritable Class TripleDesCipher
        Implements IDisposable
        Private tripleDes As TripleDESCryptoServiceProvider
        ''' <summary>
        ''' Hashes the UTF-16 bytes of key with SHA-1, which gives 20 bytes, and then resizes the
        ''' result to length bytes. ReDim Preserve truncates when length is shorter and pads with
        ''' zero bytes when it is longer. With the default 192-bit key, KeySize \ 8 is 24, so four
        ''' zero bytes follow the 20 hash bytes.
        ''' </summary>
        Private Function TruncateHash(key As String, length As Integer) As Byte()
            Dim sha1 As SHA1CryptoServiceProvider = Nothing
            Dim created As SHA1CryptoServiceProvider = Nothing
            Dim hash As Byte() = Nothing

            Try
                created = New SHA1CryptoServiceProvider
                sha1 = created
                ' created is cleared once sha1 owns the object, so the Finally block disposes it
                ' only once.
                created = Nothing
                Dim keyBytes As Byte() = Encoding.Unicode.GetBytes(key)
                hash = sha1.ComputeHash(keyBytes)
                ReDim Preserve hash(length - 1)
            Finally
                If Not IsNothing(created) Then created.Dispose()
                If Not IsNothing(sha1) Then sha1.Dispose()
            End Try
            Return hash
        End Function
        Public Sub New(key As String)
            tripleDes = New TripleDESCryptoServiceProvider
            tripleDes.Key = TruncateHash(key, (tripleDes.KeySize \ 8))
            ' The IV is derived the same way from a constant input, so it does not vary with the
            ' passphrase or between instances.
            tripleDes.IV = TruncateHash("", tripleDes.BlockSize \ 8)
        End Sub
        Public Function Encrypt(plainText As String) As String
            Dim plainBytes As Byte() = Encoding.Unicode.GetBytes(plainText)
            Dim memory As New MemoryStream
            Dim crypto As New CryptoStream(memory, tripleDes.CreateEncryptor(), CryptoStreamMode.Write)
            crypto.Write(plainBytes, 0, plainBytes.Length)
            ' FlushFinalBlock writes the last padded block, and without it the output would lack
            ' its final block.
            crypto.FlushFinalBlock()
            Return Convert.ToBase64String(memory.ToArray)
        End Function
        ''' <summary>
        ''' Reverses Encrypt. Input that is not valid Base64 throws FormatException, and nothing
        ''' here catches errors, so any exception reaches the caller.
        ''' </summary>
        Public Function Decrypt(encryptedText As String) As String
            Dim encryptedBytes As Byte() = Convert.FromBase64String(encryptedText)
            Dim memory As New MemoryStream
            Dim crypto As New CryptoStream(memory, tripleDes.CreateDecryptor(), CryptoStreamMode.Write)
            crypto.Write(encryptedBytes, 0, encryptedBytes.Length)
            crypto.FlushFinalBlock()
            Return Encoding.Unicode.GetString(memory.ToArray)
        End Function
        ''' <summary>
        ''' Only the provider is released, and because the class has no finalizer, Dispose is the
        ''' only path that releases it.
        ''' </summary>
        Protected Sub ReleaseResources(disposing As Boolean)
            If disposing Then tripleDes.Dispose()
        End Sub
        Public Sub Dispose() Implements IDisposable.Dispose
            ReleaseResources(True)
            GC.SuppressFinalize(Me)
        End Sub
    End Class
End Module
End Namespace
