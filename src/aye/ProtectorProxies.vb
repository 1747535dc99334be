' The protector replaced framework calls with small proxy methods (the K… names, btb). Each proxy
' here makes the call its call sites show. Those marked "stand-in" showed no work: the protector
' used them to hand instances to its runtime, which is not here, so they do nothing.
Imports System.Management
Imports System.Net.NetworkInformation
Imports System.Security.Cryptography
Imports System.Text

Namespace aye
Partial Friend Class aWe
    ''' <summary>
    ''' Does no work when called.
    ''' </summary>
    Private Shared Sub KFae()   ' stand-in
    End Sub

    ''' <summary>
    ''' Takes the instance and does nothing with it.
    ''' </summary>
    Private Shared Sub KJle(ByVal instance As Object)   ' stand-in
    End Sub

    Private Shared Sub KJze(ByVal instance As Object)   ' stand-in
    End Sub

    Private Shared Function KF8e() As Encoding
        ' ASCII maps each character above 127 to '?', so any non-ASCII text encoded with this
        ' cannot be recovered exactly.
        Return Encoding.ASCII
    End Function

    Private Shared Function KF3e(ByVal path As String) As String
        ' A relative path resolves against the process's current directory.
        Return IO.Path.GetFullPath(path)
    End Function

    ' Hardware values through WMI; bsw gives "" where WMI fails (as under Mono).
    Private Shared Function KFMe() As String
        Return bsw("Win32_Processor", "ProcessorId")
    End Function

    Private Shared Function KFEe() As String
        Return bsw("Win32_BIOS", "SerialNumber")
    End Function

    Private Shared Function KFBe() As String
        Return bsw("Win32_BaseBoard", "SerialNumber")
    End Function

    Private Shared Function KFHe() As String
        Return bsw("Win32_BaseBoard", "Product")
    End Function

    Private Shared Function KFJe() As String
        Return bsw("Win32_DiskDrive", "Model")
    End Function

    Private Shared Function KFge() As String
        Return bsw("Win32_OperatingSystem", "SerialNumber")
    End Function

    Private Shared Function btb() As String
        Return bsw("Win32_LogicalDisk", "VolumeSerialNumber")
    End Function

    ' These two let WMI errors through: OZe tries the next source when one throws. KFUe and KFue
    ' are one name in VB.
    Private Shared Function KF1e() As String
        Return bsx(bsy("Win32_ComputerSystemProduct"), "UUID")
    End Function

    Private Shared Function KFue() As String
        Return bsx(bsy("Win32_BIOS"), "SerialNumber")
    End Function

    Private Shared Function KEme(ByVal className As String, ByVal propertyName As String) As String
        Return bsw(className, propertyName)
    End Function

    Private Shared Function KF7e(ByVal className As String) As ManagementObjectCollection
        Return bsy(className)
    End Function

    ' Every readable value of the property, joined.
    Private Shared Function KFze(ByVal instances As ManagementObjectCollection, ByVal propertyName As String) As String
        Dim values As String = ""
        For Each mo As ManagementObject In instances
            Try
                ' An instance whose property is missing or Nothing throws here and is skipped. The
                ' values are joined with no separator, so "AB" and "C" give "ABC".
                values &= mo(propertyName).ToString()
            Catch
            End Try
        Next
        Return values
    End Function

    ' MAC address of the first Ethernet adapter, or "".
    Private Shared Function KENe() As String
        ' Only the Ethernet type counts, so wireless adapters are never chosen, and the adapter's
        ' up or down state is not checked. The address is hex with no separators, for example
        ' "001122AABBCC".
        Dim adapter As NetworkInterface = NetworkInterface.GetAllNetworkInterfaces().FirstOrDefault(Function(n) n.NetworkInterfaceType = NetworkInterfaceType.Ethernet)
        Return If(adapter Is Nothing, "", adapter.GetPhysicalAddress().ToString())
    End Function

    ' First IPv4 address of the adapter.
    Private Shared Function KESe(ByVal adapter As NetworkInterface) As Object
        ' First throws InvalidOperationException when the adapter has no IPv4 address. The
        ' IPAddress is returned as Object.
        Return adapter.GetIPProperties().UnicastAddresses.First(Function(a) a.Address.AddressFamily = Net.Sockets.AddressFamily.InterNetwork).Address
    End Function

    Private Shared Function KE4e(ByVal mac As String) As String
        ' Removes surrounding whitespace only; the case and any inner separators stay as they are.
        Return mac.Trim()
    End Function

    Private Shared Sub KFQe(ByVal provider As wizRSA, ByVal keyXml As String)
        provider.FromXmlString(keyXml)
    End Sub

    Private Shared Function KFve(ByVal provider As wizRSA, ByVal data As Byte(), ByVal halg As HashAlgorithm, ByVal signature As Byte()) As Boolean
        Return provider.VerifyData(data, halg, signature)
    End Function

    Private Shared Sub KJDe(ByVal licence As a5e.aDe, ByVal status As IntelliLock.Licensing.LicenseStatus)
        ' Goes through aDe.m8e, which sets LicenseStatus2.
        licence.m8e(status)
    End Sub

    Private Shared Sub KJte(ByVal timer As System.Threading.Timer)
        ' Disposing stops any further callbacks from this timer.
        timer.Dispose()
    End Sub

    Private Shared Function Kg0e(ByVal value As Integer) As age
        Return value
    End Function

    Private Shared Function Kg5e(ByVal halg As HashAlgorithm, ByVal buffer As Byte()) As Object
        Return halg.ComputeHash(buffer)
    End Function

    Private Shared Function Kg6e(ByVal a As age, ByVal b As age) As age
        Return a.gcd(b)
    End Function

    Private Shared Function Kg8e(ByVal a As age, ByVal b As age) As Boolean
        Return a <> b
    End Function

    Private Shared Function KgCe(ByVal text As String) As Object
        ' Text that is not valid Base64 throws FormatException; the byte array is returned as
        ' Object.
        Return Convert.FromBase64String(text)
    End Function

    Private Shared Function KgLe(ByVal a As age, ByVal b As age) As age
        Return a - b
    End Function

    Private Shared Function KgOe(ByVal a As String, ByVal b As String, ByVal ignoreCase As Boolean) As Integer
        ' The result is negative, zero or positive, and ignoreCase compares under the current
        ' culture.
        Return String.Compare(a, b, ignoreCase)
    End Function

    Private Shared Function Kgoe(ByVal name As String) As Object
        ' Returns the dotted OID for a known name, for example "SHA1" gives "1.3.14.3.2.26", and
        ' Nothing for an unknown name.
        Return CryptoConfig.MapNameToOID(name)
    End Function

    Private Shared Function KgSe(ByVal a As age, ByVal b As age) As age
        Return a * b
    End Function

    Private Shared Function KgYe(ByVal a As age, ByVal b As UInteger) As Boolean
        Return a <> b
    End Function

    Private Shared Sub KgZe(ByVal source As Array, ByVal sourceIndex As Integer, ByVal destination As Array, ByVal destinationIndex As Integer, ByVal length As Integer)
        ' Throws when either range runs past the end of its array.
        Array.Copy(source, sourceIndex, destination, destinationIndex, length)
    End Sub

    Private Shared Function Kgbe(ByVal token As Integer) As RuntimeTypeHandle
        Return aOe.are.e53w34m968awCm9P85taUZe(token)
    End Function

    Private Shared Function Kgfe(ByVal handle As RuntimeTypeHandle) As Type
        ' Turns the handle from Kgbe into the Type it names.
        Return Type.GetTypeFromHandle(handle)
    End Function

    Private Shared Sub Kgme(ByVal rng As RandomNumberGenerator, ByVal data As Byte())
        ' Fills the whole array, so its length decides how many random bytes are produced.
        rng.GetBytes(data)
    End Sub
End Class
End Namespace

Namespace aHe
    Partial Friend Class aAe
        ''' <summary>
        ''' Does nothing with the instance it receives.
        ''' </summary>
        Private Shared Sub KH5e(ByVal instance As Object)   ' stand-in
        End Sub
    End Class
End Namespace

Namespace aue
    Partial Friend NotInheritable Class aPe
        ''' <summary>
        ''' Does nothing with the instance it receives.
        ''' </summary>
        Private Shared Sub KHLe(ByVal instance As Object)   ' stand-in
        End Sub
    End Class
End Namespace

Namespace a5e
    Partial Friend Class aDe
        ''' <summary>
        ''' Does nothing with the instance it receives.
        ''' </summary>
        Private Shared Sub KHde(ByVal instance As Object)   ' stand-in
        End Sub
    End Class
End Namespace
