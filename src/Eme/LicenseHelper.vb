' Drives license state changes through one call made under the lock aye.aWe.Hie, so these run one
' at a time, as do the calls in EncryptionHelper. The deactivate methods clear ResultText, make
' the call, then record Deactivated in three places on the object from aoe.ape.Epe(), and return
' ResultText. Reactivation records Reactivated only when the call returns an object.
Namespace Eme
Friend Class LicenseHelper
    ''' <summary>
    ''' Cleared before each deactivation so a caller never gets text left over from an earlier one.
    ''' </summary>
    Friend Shared ResultText As String = String.Empty

    ''' <summary>
    ''' Always returns False, so a check can show its message and fail in one statement.
    ''' </summary>
    Public Shared Function RejectWithMessage() As Boolean
        aye.aWe.ShowMessage(aXe.aVe.brq(19184))
        Return False
    End Function

    Public Shared Function RejectWithNotice() As Boolean
        aye.aWe.ShowMessage(aXe.aVe.brq(19188))
        Return False
    End Function

    Public Shared Function DeactivateLicense() As String
        SyncLock aye.aWe.Hie
            ResultText = String.Empty
            Dim manager As New aye.aWe
            manager.Oce(Nothing, GetType(a1e.aYe), Nothing, True, False, True, False, String.Empty, String.Empty, Nothing, False, False, False)

            aoe.ape.Epe().mZe(IntelliLock.Licensing.LicenseStatus.Deactivated)
            aoe.ape.Epe().m8e(IntelliLock.Licensing.LicenseStatus.Deactivated)
            aoe.ape.Epe().mHe(IntelliLock.Licensing.LicenseStatus.Deactivated)
            Return ResultText
        End SyncLock
    End Function

    Public Shared Function DeactivateLicenseWithOptions(ByVal option1 As Boolean, ByVal option2 As Boolean, ByVal option3 As Boolean, ByVal option4 As Boolean, ByVal option5 As Boolean, ByVal option6 As Boolean) As String
        SyncLock aye.aWe.Hie
            ResultText = String.Empty
            Dim manager As New aye.aWe
            ' Differs from DeactivateLicense only in passing the text that O4e builds from the six
            ' flags, in place of an empty string.
            manager.Oce(Nothing, GetType(a1e.aYe), Nothing, True, False, True, False, aye.aWe.O4e(option1, option2, option3, option4, option5, option6), String.Empty, Nothing, False, False, False)

            aoe.ape.Epe().mZe(IntelliLock.Licensing.LicenseStatus.Deactivated)
            aoe.ape.Epe().m8e(IntelliLock.Licensing.LicenseStatus.Deactivated)
            aoe.ape.Epe().mHe(IntelliLock.Licensing.LicenseStatus.Deactivated)
            Return ResultText
        End SyncLock
    End Function

    Public Shared Function ReactivateLicense(ByVal licenseKey As String) As Boolean
        SyncLock aye.aWe.Hie
            Dim manager As New aye.aWe
            If manager.Oce(Nothing, GetType(a1e.aYe), Nothing, True, False, False, True, licenseKey, String.Empty, Nothing, False, False, False) Is Nothing Then
                ' On Nothing the three statuses stay as they were.
                Return False
            Else
                aoe.ape.Epe().mZe(IntelliLock.Licensing.LicenseStatus.Reactivated)
                aoe.ape.Epe().m8e(IntelliLock.Licensing.LicenseStatus.Reactivated)
                aoe.ape.Epe().mHe(IntelliLock.Licensing.LicenseStatus.Reactivated)
                Return True
            End If
        End SyncLock
    End Function
End Class
End Namespace
