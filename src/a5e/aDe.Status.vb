Namespace a5e
Partial Friend Class aDe
    Friend Function mFe() As IntelliLock.Licensing.LicenseStatus
        ' Returns whatever mZe last stored.
        Return LicenseStatus
    End Function

    Friend Sub mZe(ByVal status As IntelliLock.Licensing.LicenseStatus)
        LicenseStatus = status
    End Sub

    Friend Sub m8e(ByVal status As IntelliLock.Licensing.LicenseStatus)
        LicenseStatus2 = status
    End Sub

    Friend Sub mHe(ByVal status As IntelliLock.Licensing.LicenseStatus)
        LicenseStatus3 = status
    End Sub

    Friend Function mVe() As IntelliLock.Licensing.LicenseLocation
        Return LicenseLocation
    End Function

    Friend Sub dKe(ByVal executionsUsed As Integer)
        ' The count is stored as given and is not checked.
        Me.ExecutionsUsed = executionsUsed
    End Sub

    Friend Sub dNe(ByVal daysUsed As Integer)
        ' Stores what remains rather than the days used: with ExpirationDays 30 and 12 days used,
        ' DaysLeft is 18. Nothing clamps the result, so overuse makes it negative.
        DaysLeft = ExpirationDays - daysUsed
    End Sub
End Class
End Namespace
