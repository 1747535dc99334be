' Builds a client from the key and returns what it makes of data.
Namespace E0e
Friend Class EncryptStringHelper
    Public Shared Function ProcessBytes(ByVal key As String, ByVal data() As Byte) As Byte()
        Dim processor As New aye.aWe.ateClient(key)
        Return processor.VVe(data)
    End Function
End Class
End Namespace
