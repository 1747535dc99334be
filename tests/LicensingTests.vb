Imports System.ComponentModel
Imports System.Net
Imports System.Net.Sockets
Imports System.Security.Cryptography
Imports System.Text
Imports IntelliLock.Licensing
Imports Microsoft.Win32

''' <summary>
''' xUnit calls Dispose after each test. It removes the licence files and the registry tree the test
''' may have written.
''' </summary>
Public Class LicensingTests
    Implements IDisposable

    Private Shared ReadOnly ProgramFile As String = Path.Combine(Path.GetDirectoryName(GetType(aye.aWe).Assembly.Location), aye.aWe.Hwe)
    Private Shared ReadOnly SharedFile As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & aye.aWe.aUe.H8e & aye.aWe.Hwe
    ''' <summary>
    ''' Whether the registry tree lives under LocalMachine or CurrentUser depends on aye.aWe.OPe().
    ''' </summary>
    Private Shared ReadOnly Root As RegistryKey = If(aye.aWe.OPe(), Registry.LocalMachine, Registry.CurrentUser)

    ' A licence in the program's layout (length, payload, signature) not signed by the vendor.
    Private Shared Function FakeLicence() As Byte()
        Dim payload As Byte() = Encoding.UTF8.GetBytes("<record><VUe>30</VUe></record>")
        ' BitConverter uses machine byte order, and ProcessData_returns... reads the length back
        ' the same way with ToInt32 at offset 0.
        Return BitConverter.GetBytes(payload.Length).Concat(payload).Concat(New Byte(127) {}).ToArray()
    End Function

    Private Shared Function Stored(ByVal key As String, ByVal seen As Date) As String
        ' Builds a serialized record holding the key and its timestamp, which is what the tests
        ' plant in the registry and the shared file.
        Return New aye.aWe.ave With {.Bhe = key, .Bve = seen}.Bwe(aye.aWe.Hue, aye.aWe.Hee)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        File.Delete(ProgramFile)
        File.Delete(SharedFile)
        ' With False, DeleteSubKeyTree does not throw when the key is missing. The trailing
        ' backslash is trimmed because HZe also serves as a path prefix.
        Root.DeleteSubKeyTree(aye.aWe.aUe.HZe.TrimEnd("\"c), False)
    End Sub

    <Fact>
    Public Sub Check_refuses_and_LicenseAccess_reports_the_status()
        Dim current As a5e.aDe = aoe.ape.Epe()
        ' Starting from Undefined means the NotLicensed status checked below comes from this
        ' Validate call.
        current.mZe(LicenseStatus.Undefined)
        current.LicenseKey = Convert.ToBase64String(FakeLicence())
        Assert.Throws(Of LicenseException)(Sub() LicenseManager.Validate(GetType(a1e.aYe)))
        Assert.Same(current, a1e.LicenseAccess.CurrentLicense)
        Assert.Equal(LicenseStatus.NotLicensed, a1e.LicenseAccess.CurrentLicenseStatus)
        current.LicenseKey = ""
        ' With an empty key, GetLicense returns Nothing instead of a licence.
        Assert.Null(New aye.aWe().GetLicense(Nothing, GetType(a1e.aYe), Nothing, False))
    End Sub

    <Fact>
    Public Sub Deactivate_removes_the_key_and_returns_a_code_from_the_hardware_id()
        Dim current As a5e.aDe = aoe.ape.Epe()
        current.LicenseKey = "stored"
        Assert.Equal("stored", current.LicenseKey)
        Dim plain As String = Eme.LicenseHelper.DeactivateLicense()
        Assert.Equal("", current.LicenseKey)
        ' The status reads through mFe and both status properties must all agree after
        ' deactivation.
        Assert.Equal({LicenseStatus.Deactivated, LicenseStatus.Deactivated, LicenseStatus.Deactivated}, {current.mFe(), current.LicenseStatus2, current.LicenseStatus3})
        Dim all As String = Eme.LicenseHelper.DeactivateLicenseWithOptions(True, True, True, True, True, True)
        Dim none As String = Eme.LicenseHelper.DeactivateLicenseWithOptions(False, False, False, False, False, False)
        ' The plain call, all options on and all options off must give three different codes.
        Assert.Equal(3, {plain, all, none}.Distinct().Count())
        ' A code is Base64 of encrypted UTF-16 text, and this lambda undoes both steps.
        Dim decode = Function(code As String) Encoding.Unicode.GetString(EEe.EncryptionHelper.Decrypt(Convert.FromBase64String(code)))
        Assert.Equal(aye.aWe.aUe.Hde, decode(plain))
        Assert.Equal(aye.aWe.O4e(True, True, True, True, True, True), decode(all))
    End Sub

    <Fact>
    Public Sub Reactivate_and_ValidateData_refuse_and_leave_the_status()
        Dim current As a5e.aDe = aoe.ape.Epe()
        current.mZe(LicenseStatus.Deactivated)
        ' "…" is not valid Base64 and the second input is unsigned. Both are refused, and the
        ' status and the empty key stay as they were.
        Assert.False(Eme.LicenseHelper.ReactivateLicense("…"))
        Assert.False(Eme.LicenseHelper.ReactivateLicense(Convert.ToBase64String(FakeLicence())))
        Assert.False(EEe.EncryptionHelper.ValidateData(FakeLicence()))
        Assert.Equal(LicenseStatus.Deactivated, current.mFe())
        Assert.Equal("", current.LicenseKey)
    End Sub

    <Theory>
    <InlineData(0, 16)>
    <InlineData(15, 16)>
    <InlineData(16, 32)>
    <InlineData(20, 32)>
    Public Sub Encrypt_pads_to_whole_blocks_and_Decrypt_restores(ByVal length As Integer, ByVal encryptedLength As Integer)
        ' Traced from the cases: 0 and 15 bytes give 16, while 16 and 20 bytes give 32. Output
        ' fills whole 16-byte blocks, and a length that is already a multiple of 16 gains one more
        ' block.
        Dim data As Byte() = Enumerable.Range(1, length).Select(Function(i) CByte(i)).ToArray()
        Dim encrypted As Byte() = EEe.EncryptionHelper.Encrypt(data)
        Assert.Equal(encryptedLength, encrypted.Length)
        Assert.Equal(data, EEe.EncryptionHelper.Decrypt(encrypted))
    End Sub

    <Fact>
    Public Sub Decrypt_of_bad_data_is_Nothing_and_the_key_hash_has_16_bytes()
        Assert.Null(EEe.EncryptionHelper.Decrypt({1, 2, 3}))
        Assert.Equal(16, EEe.EncryptionHelper.ComputeKeyHash().Length)
    End Sub

    <Fact>
    Public Sub ProcessData_returns_the_payload_it_reads_or_nothing()
        Dim data As Byte() = FakeLicence()
        ' The expected result is the bytes after the 4-byte length, as many as it names. Two bytes
        ' cannot hold a length, so the result is empty.
        Assert.Equal(data.Skip(4).Take(BitConverter.ToInt32(data, 0)).ToArray(), EEe.EncryptionHelper.ProcessData(data))
        Assert.Empty(EEe.EncryptionHelper.ProcessData({1, 2}))
    End Sub

    <Theory>
    <InlineData(True, True, True, True, True, True)>
    <InlineData(True, False, False, False, False, False)>
    <InlineData(False, True, False, True, False, True)>
    <InlineData(False, False, False, False, False, False)>
    Public Sub Create_is_O4e_with_its_flags_reordered(ByVal f1 As Boolean, ByVal f2 As Boolean, ByVal f3 As Boolean, ByVal f4 As Boolean, ByVal f5 As Boolean, ByVal f6 As Boolean)
        ' Create passes its second flag into O4e's fourth place, its third into the second and its
        ' fourth into the third. The other flags keep their places.
        Assert.Equal(aye.aWe.O4e(f1, f3, f4, f2, f5, f6), aHe.aAe.Create(f1, f2, f3, f4, f5, f6))
    End Sub

    <Fact>
    Public Sub Hardware_ids_differ_by_flags_and_keep_their_formats()
        Assert.NotEqual(aye.aWe.O4e(True, True, True, True, True, True), aye.aWe.O4e(False, True, True, True, True, True))
        Assert.StartsWith("ren", aye.aWe.O4e(False, False, False, False, False, False))
        Assert.Matches("^DSZ\d{6}(-\d{4}){3}-\d{14}$", aye.aWe.OFe())
        Assert.Matches("^Dsz\d{6}(-\d{4}){3}-\d{6}$", aye.aWe.OZe())
    End Sub

    <Fact>
    Public Sub LicenseKey_goes_to_registry_and_files_and_the_newest_copy_wins()
        Dim current As a5e.aDe = aoe.ape.Epe()
        current.LicenseKey = "first"
        Assert.Equal("first", current.LicenseKey)
        Dim written As New aye.aWe.ave()
        ' Reads the stored value back from the registry and deserializes it with BLe, so Bhe
        ' should hold the key that was set.
        written.BLe(CStr(Root.OpenSubKey(aye.aWe.aUe.HZe & aye.aWe.HYe & aXe.aVe.brq(19164)).GetValue(aXe.aVe.brq(19168))), aye.aWe.Hue, aye.aWe.Hee)
        Assert.Equal("first", written.Bhe)
        Assert.True(File.Exists(ProgramFile) AndAlso File.Exists(SharedFile))
        Using key As RegistryKey = Root.CreateSubKey(aye.aWe.aUe.HZe & aye.aWe.HYe & aXe.aVe.brq(19148))
            key.SetValue(aXe.aVe.brq(19152), Stored("registry", Date.Now.AddDays(-1)))
        End Using
        ' Once a registry copy is planted, reading the key returns it.
        Assert.Equal("registry", current.LicenseKey)
        ' The shared file holds UTF-16 text. This copy is stamped now, later than the registry
        ' copy stamped a day back, so it wins.
        File.WriteAllBytes(SharedFile, Encoding.Unicode.GetBytes(Stored("shared", Date.Now)))
        Assert.Equal("shared", current.LicenseKey)
    End Sub

    <Fact>
    Public Sub ProcessBytes_is_refused_by_the_licence_server()
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        ' Port 0 lets the system choose a free port. The probe is stopped so that the server below
        ' can bind that port.
        Dim port As Integer = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        Using server As New LicenseServer(port)
            Dim ex As WebException = Assert.Throws(Of WebException)(Function() E0e.EncryptStringHelper.ProcessBytes(server.Url, {1, 2, 3}))
            ' The refusal surfaces as a WebException whose response carries status 403.
            Assert.Equal(HttpStatusCode.Forbidden, CType(ex.Response, HttpWebResponse).StatusCode)
        End Using
    End Sub

    <Fact>
    Public Sub WizRSA_encrypts_signs_and_verifies_with_an_imported_key_pair()
        Using reference As New RSACryptoServiceProvider(1024)
            Dim rsa As New aye.aWe.wizRSA(1024)
            Dim keys As RSAParameters = reference.ExportParameters(True)
            ' The key pair made by the reference provider is imported, so results can be checked
            ' both ways between the two implementations.
            rsa.ImportParameters(keys)
            Assert.True(rsa.IsKeyPair())
            Dim message As Byte() = Encoding.ASCII.GetBytes("licence")
            Assert.Equal(message, rsa.Decrypt(rsa.Encrypt(message, False), False))
            Assert.Equal(message, reference.Decrypt(rsa.Encrypt(message, False), False))
            For Each name As String In {"SHA1", "MD5"}
                Dim hash As Byte() = HashAlgorithm.Create(name).ComputeHash(message)
                Dim algorithm = If(name = "SHA1", aye.aWe.el0HACAw0TERCf30bC.SHA1, aye.aWe.el0HACAw0TERCf30bC.MD5)
                Dim signature As Byte() = rsa.SignHash(hash, algorithm)
                Assert.True(rsa.VerifyHash(hash, signature, algorithm))
                Assert.True(reference.VerifyHash(hash, CryptoConfig.MapNameToOID(name), signature))
                ' Flipping one bit in the last byte of the signature must make verification fail.
                signature(signature.Length - 1) = signature(signature.Length - 1) Xor CByte(1)
                Assert.False(rsa.VerifyHash(hash, signature, algorithm))
            Next
            ' Changing one modulus bit leaves the imported parameters no longer a matching pair.
            keys.Modulus(keys.Modulus.Length - 1) = keys.Modulus(keys.Modulus.Length - 1) Xor CByte(2)
            rsa.ImportParameters(keys)
            Assert.False(rsa.IsKeyPair())
        End Using
    End Sub
End Class
