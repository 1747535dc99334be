Namespace Helpers
    ''' <summary>
    ''' Result of the URL check (HelperModule.CheckUrl): whether the address is accepted, and why not.
    ''' </summary>
    Friend Class UrlCheckResult
        Friend ReadOnly IsValid As Boolean
        Friend ReadOnly Message As String

        Friend Sub New(ByVal valid As Boolean, Optional ByVal message As String = "")
            IsValid = valid
            Me.Message = message
        End Sub
    End Class
End Namespace
