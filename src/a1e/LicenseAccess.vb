' Exposes the object from aoe.ape.Epe(), and the status its mFe returns, as read-only properties.
Namespace a1e
Friend Module LicenseAccess

    Public ReadOnly Property CurrentLicense As a5e.aDe
        Get
            Return aoe.ape.Epe()
        End Get
    End Property

    Public ReadOnly Property CurrentLicenseStatus As IntelliLock.Licensing.LicenseStatus
        Get
            Return aoe.ape.Epe().mFe()
        End Get
    End Property
End Module
End Namespace
