Namespace Helpers
    Friend Module TextEncoder
        ''' <summary>
        ''' Encodes link-button XML for a rectangle's Contents: Base64 of its UTF-8 bytes
        ''' (StringHelper.Decode reverses it).
        ''' </summary>
        Friend Function Encode(ByVal text As String) As String
            Return Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes(text))
        End Function
    End Module
End Namespace
