' Groups two kinds of work. License calls run under the shared lock aye.aWe.Hie, and results come
' back through ResultBytes. Rijndael encryption and decryption in CBC mode use the fixed key and
' IV held on aye.aWe. Encrypt and Decrypt undo each other because both use those same two fields,
' and ComputeKeyHash gives the MD5 digest of a built-in string.
Imports System.IO
Imports System.Security.Cryptography

Namespace EEe
Friend Class EncryptionHelper
    ''' <summary>
    ''' Reset at the start of each ProcessData call and returned at its end, so a fresh empty array
    ''' means no result was stored.
    ''' </summary>
    Friend Shared ResultBytes As Byte() = New Byte() {}

    Public Shared Function ValidateData(ByVal data() As Byte) As Boolean
        SyncLock aye.aWe.Hie
            ' Validity is judged only by whether the call returns an object; Nothing means the
            ' data is invalid.
            If New aye.aWe().Oce(Nothing, GetType(a1e.aYe), Nothing, True, False, False, False, String.Empty, String.Empty, data, False, True, False) Is Nothing Then
                Return False
            Else
                Return True
            End If
        End SyncLock
    End Function

    Public Shared Function ProcessData(ByVal data() As Byte) As Byte()
        ResultBytes = New Byte() {}

        SyncLock aye.aWe.Hie
            Dim manager As New aye.aWe
            manager.Oce(Nothing, GetType(a1e.aYe), Nothing, True, False, False, False, String.Empty, String.Empty, data, False, False, True)
        End SyncLock
        Return ResultBytes
    End Function

    Public Shared Function Encrypt(ByVal input() As Byte) As Byte()
        Dim result() As Byte
        Dim data() As Byte
        Dim rijndael As RijndaelManaged
        Dim transform As ICryptoTransform
        Dim memory As MemoryStream
        Dim crypto As CryptoStream

        result = input
        data = result
        rijndael = New RijndaelManaged()
        rijndael.Mode = CipherMode.CBC
        transform = rijndael.CreateEncryptor(aye.aWe.Hue, aye.aWe.Hee)
        memory = New MemoryStream()
        crypto = New CryptoStream(memory, transform, CryptoStreamMode.Write)
        crypto.Write(data, 0, data.Length)
        ' Writes the final padded block, which would otherwise be lost; with the default PKCS7
        ' padding, 10 input bytes give 16 out and 16 give 32.
        crypto.FlushFinalBlock()
        result = memory.ToArray()
        memory.Close()

        Return result
    End Function

    Public Shared Function Decrypt(ByVal input() As Byte) As Byte()
        Dim transform As ICryptoTransform
        Dim memory As MemoryStream
        Dim crypto As CryptoStream
        Dim decrypted() As Byte
        Dim result() As Byte = Nothing

        Try
            Dim data() As Byte = input
            Dim rijndael As New RijndaelManaged()
            rijndael.Mode = CipherMode.CBC
            transform = rijndael.CreateDecryptor(aye.aWe.Hue, aye.aWe.Hee)
            memory = New MemoryStream()
            crypto = New CryptoStream(memory, transform, CryptoStreamMode.Write)
            crypto.Write(data, 0, data.Length)
            crypto.FlushFinalBlock()
            decrypted = memory.ToArray()
            memory.Close()
            crypto.Close()
            result = decrypted
        Catch
            ' Any failure, such as bad padding from a wrong key or a Nothing input, yields Nothing
            ' instead of an exception.
            result = Nothing
        End Try
        Return result
    End Function

    Public Shared Function ComputeKeyHash() As Byte()
        Dim hasher As MD5 = New MD5CryptoServiceProvider()
        Dim hash() As Byte
        hash = hasher.ComputeHash(GetKeyBytes())

        Return hash
    End Function

    Friend Shared Function GetKeyBytes() As Byte()
        ' UTF-16 little-endian uses two bytes per character, so the MD5 input is twice the
        ' string's length.
        Return System.Text.Encoding.Unicode.GetBytes(aXe.aVe.brq(19192))
    End Function
End Class
End Namespace
