Namespace a1e
''' <summary>
''' The licensed type: LicenseManager checks it through aye.aWe.
''' </summary>
<System.ComponentModel.LicenseProvider(GetType(Global.aye.aWe))>
Friend Class aYe
End Class
End Namespace
