' Stand-in for IntelliLock.Licensing, the licensing library of the protector (not available):
' the two enums the program uses, with the members it uses.
Namespace IntelliLock.Licensing
    Public Enum LicenseStatus
        Undefined
        Licensed
        NotLicensed
        EvaluationExpired
        FullVersionExpired
        Deactivated
        Reactivated
        FloatingLicenseServerTimeout
    End Enum

    Public Enum LicenseLocation
        Undefined
        HDD
        ExternalAssembly
    End Enum
End Namespace
