Namespace aoe
Friend NotInheritable Class ape
    Private Shared ReadOnly current As New a5e.aDe()

    ' The one current licence.
    Friend Shared Function Epe() As a5e.aDe
        Return current
    End Function

    ' Runs the check again (after the floating licence server timed out).
    Friend Shared Sub bzr()
        Dim provider As New aye.aWe()
        provider.Oce(Nothing, GetType(a1e.aYe), Nothing, False, False, False, False, String.Empty, String.Empty, Nothing, False, False, False)
    End Sub
End Class
End Namespace
