Namespace te
    Friend Module l
        ''' <summary>
        ''' Encodes link-button XML for a rectangle's Contents: Base64 of its UTF-8 bytes (m2e.mge.apt reverses it).
        ''' </summary>
        Friend Function gq(ByVal text As String) As String
            Return Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes(text))
        End Function
    End Module
End Namespace
