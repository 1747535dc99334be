Imports System.ComponentModel
Imports System.IO
Imports System.Security.Cryptography
Imports System.Security.Principal
Imports System.Text
Imports System.Threading
Imports Microsoft.Win32

Namespace aye
Partial Friend Class aWe
    ''' <summary>
    ''' Lock object that Oce holds for a whole check, so a check does not run at the same time as a
    ''' timer callback that takes the same lock and rewrites the stored record.
    ''' </summary>
    Friend Shared ReadOnly Hie As New Object()
    ''' <summary>
    ''' Its 32 ASCII characters give 32 bytes, so RijndaelManaged uses a 256-bit key for the stored
    ''' record and for the floating server's replies.
    ''' </summary>
    Friend Shared ReadOnly Hue As Byte() = Encoding.ASCII.GetBytes("wizDeepClickEditor.licence.store")
    ''' <summary>
    ''' Its 16 characters give the 16-byte IV that matches Rijndael's 128-bit default block size.
    ''' </summary>
    Friend Shared ReadOnly Hee As Byte() = Encoding.ASCII.GetBytes("aye.aWe.ave.iv.1")
    Friend Const Hwe As String = "wizDeepClickEditor.lic"

    Public Overrides Function GetLicense(ByVal context As LicenseContext, ByVal type As Type, ByVal instance As Object, ByVal allowExceptions As Boolean) As System.ComponentModel.License
        ' Every extra flag is False and both texts are empty, so Oce runs the plain check: it
        ' verifies the stored key, sets the status and starts the enforcement timers.
        Return Oce(context, type, instance, allowExceptions, False, False, False, String.Empty, String.Empty, Nothing, False, False, False)
    End Function

    ''' <summary>
    ''' The licence check. The licence (the stored key, the reactivation key or the data) is Base64
    ''' text or bytes: payload length (4 bytes), payload (the a6e fields as XML), signature. It is
    ''' verified with the public key behind the hidden store. Returns a licence, or Nothing; throwing
    ''' for allowExceptions is left to LicenseManager.
    ''' </summary>
    Friend Function Oce(ByVal context As LicenseContext, ByVal type As Type, ByVal instance As Object, ByVal allowExceptions As Boolean, ByVal unusedFlag As Boolean, ByVal deactivate As Boolean, ByVal reactivate As Boolean, ByVal keyOrHardwareId As String, ByVal unusedText As String, ByVal data As Byte(), ByVal unusedFlag2 As Boolean, ByVal validateOnly As Boolean, ByVal process As Boolean) As System.ComponentModel.License
        SyncLock Hie
            Dim current As a5e.aDe = aoe.ape.Epe()
            If deactivate Then
                current.LicenseKey = String.Empty
                ' Deactivation clears the key and sets ResultText to the encrypted Unicode bytes
                ' of the given text, or of the hardware ID when none is given. It returns before
                ' the record is read.
                Eme.LicenseHelper.ResultText = Convert.ToBase64String(EEe.EncryptionHelper.Encrypt(Encoding.Unicode.GetBytes(If(keyOrHardwareId = "", aUe.Hde, keyOrHardwareId))))
                Return Nothing
            End If
            Dim record As ave = ReadRecord(type)
            Dim licence As Byte() = Nothing, payload As Byte() = Nothing, verified As Boolean = False
            Try
                ' The source is chosen in this order: the data bytes, else the reactivation key,
                ' else the key kept in the record. Bad Base64 or a short array throws into the
                ' empty Catch and leaves verified False.
                licence = If(data, Convert.FromBase64String(If(reactivate, keyOrHardwareId, record.Bhe)))
                ' The length is read in little-endian order. With 200 there, the payload is bytes
                ' 4 to 203 and the signature is byte 204 onward; Take stops early if fewer bytes
                ' remain.
                Dim length As Integer = BitConverter.ToInt32(licence, 0)
                payload = licence.Skip(4).Take(length).ToArray()
                ' In process mode the payload is handed back before the signature is checked.
                If process Then
                    EEe.EncryptionHelper.ResultBytes = payload
                    Return Nothing
                End If
                verified = OJe(O8e(aXe.aVe.brq(19116)), payload, licence.Skip(4 + length).ToArray())
            Catch
            End Try
            If Not verified Then
                ' Only a plain check records NotLicensed; reactivation, validation and process
                ' mode leave the status as it was.
                If Not (reactivate OrElse validateOnly OrElse process) Then current.mZe(IntelliLock.Licensing.LicenseStatus.NotLicensed)
                Return Nothing
            End If
            Dim info As New a6e()
            ReadFields(info, Encoding.UTF8.GetString(payload))
            ' A reactivation key is stored only after its signature has passed.
            If reactivate Then current.LicenseKey = keyOrHardwareId
            If Not (reactivate OrElse validateOnly) Then
                current.mZe(IntelliLock.Licensing.LicenseStatus.Licensed)
                current.LicenseLocation = IntelliLock.Licensing.LicenseLocation.HDD
                current.ExpirationDays = info.VUe
                ' Only a plain check applies the licence limits.
                StartTimers(info, record, type)
            End If
            Return New License(instance, Convert.ToBase64String(licence))
        End SyncLock
    End Function

    ' The newest readable copy of the record: registry (where the key getter reads it), the file
    ' beside the program, the shared file.
    Private Shared Function ReadRecord(ByVal type As Type) As ave
        Dim texts As New List(Of String)
        Try
            ' Administrators read from HKEY_LOCAL_MACHINE and other users from HKEY_CURRENT_USER,
            ' the same choice the timers make when they write.
            Dim root As RegistryKey = If(OPe(), Registry.LocalMachine, Registry.CurrentUser)
            ' The Wow6432Node path is tried only when the first key is missing. If both are
            ' missing, GetValue fails on Nothing and the Catch adds no text.
            Dim key As RegistryKey = If(root.OpenSubKey(aUe.HZe & HYe & aXe.aVe.brq(19148)), root.OpenSubKey(aUe.HOe & HYe & aXe.aVe.brq(19148)))
            texts.Add(CStr(key.GetValue(aXe.aVe.brq(19152))))
        Catch
        End Try
        Try
            ' Both files share one Try, so if reading the file beside the program throws, the
            ' shared file is not read.
            texts.Add(OOe(Path.GetDirectoryName(aXe.aVe.brt(type.Assembly)), Hwe))
            texts.Add(Encoding.Unicode.GetString(OXe(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & aUe.H8e & Hwe)))
        Catch
        End Try
        Dim result As ave = Nothing
        For Each text As String In texts
            Dim record As New ave()
            Try
                record.BLe(text, Hue, Hee)
                ' Copies that fail to decrypt or parse are skipped. The comparison is strict, so
                ' on a tie the earlier source wins, in order registry, local file, shared file.
                If result Is Nothing OrElse record.B6e > result.B6e Then result = record
            Catch
            End Try
        Next
        Return If(result, New ave())
    End Function

    ' For a verified licence with limits: the notice when it has already expired, otherwise the
    ' enforcement timers, each registered in its shared field.
    Private Shared Sub StartTimers(ByVal info As a6e, ByVal record As ave, ByVal type As Type)
        Const minute As Integer = 60000
        ' AndAlso binds tighter than OrElse, giving three tests: the date has passed, days used
        ' exceed the limit, or executions reached the limit. For example, VUe 30 with BKe 31 shows
        ' the notice at once and starts no timers.
        If info.Voe <> Date.MinValue AndAlso Date.Now >= info.Voe OrElse info.VUe > 0 AndAlso record.BKe > info.VUe OrElse info.Vee > 0 AndAlso record.Bae >= info.Vee Then
            aee.kne = New aee(info, type.Assembly)
            aee.kne.kMe = New Timer(AddressOf aee.kne.kLe)
            ' A due time of 0 with an Infinite period makes the callback run once, immediately.
            aee.kne.kMe.Change(0, Timeout.Infinite)
            Return
        End If
        If info.Voe <> Date.MinValue Then
            ' Each limit that is set gets its own tracker, so several can run together.
            aje.kxe = New aje(info, record, type, Hue, Hee) With {.kGe = info.GraceTicks}
            aje.kxe.kPe = New Timer(AddressOf aje.kxe.kve)
            aje.kxe.kPe.Change(0, minute)
        End If
        If info.VUe > 0 Then
            ' On first use the day count starts from today's midnight.
            If record.Bxe = Date.MinValue Then record.Bxe = Date.Today
            aIe.k4e = New aIe(info, record, type, Hue, Hee) With {.kFe = info.GraceTicks}
            aIe.k4e.k2e = New Timer(AddressOf aIe.k4e.kbe)
            aIe.k4e.k2e.Change(0, minute)
        End If
        If info.Vee > 0 Then
            LicenseCheckTimerClass._instance = New LicenseCheckTimerClass(info, record, type, Hue, Hee)
            LicenseCheckTimerClass._instance.tmrQueryLicense = New Timer(AddressOf LicenseCheckTimerClass._instance.QueryLiceneCallback)
            LicenseCheckTimerClass._instance.tmrQueryLicense.Change(0, Timeout.Infinite)
        End If
        ' The floating-server check runs only when a server URL is set.
        If info.FloatingServerUrl <> "" Then
            afe.kse = New afe(info)
            afe.kse.k0e = New Timer(AddressOf afe.kse.kje)
            afe.kse.k0e.Change(0, minute)
        End If
    End Sub

    Partial Private Class afe
        Friend Sub New(ByVal info As a6e)
            kueInfo = info
            kge = info.FloatingServerUrl
            koe = info.FloatingTimeout
            kUe = info.FloatingId
            ' These hardware-ID bytes are appended to every request sent to the server.
            kNe = Encoding.Unicode.GetBytes(aUe.Hde)
            ' A new Guid per instance, sent in every request from this run.
            kTe = Guid.NewGuid()
            ' Setting it to now starts the timeout from construction, before any reply.
            kIe = Date.Now
        End Sub

        ' The notice after the server stopped answering.
        Private Sub kWe(ByVal info As a6e)
            If info.VGe Then ShowMessage(info.VZe)
        End Sub
    End Class

    Friend Shared Sub ShowMessage(ByVal text As String)
        MessageBox.Show(text)
    End Sub

    ' True for an administrator, who keeps the record in the machine's registry hive.
    Friend Shared Function OPe() As Boolean
        Return New WindowsPrincipal(WindowsIdentity.GetCurrent()).IsInRole(WindowsBuiltInRole.Administrator)
    End Function

    ' 32 hex digits: the MD5 hash of the text's UTF-16 bytes.
    Friend Shared Function ODe(ByVal text As String) As String
        ' BitConverter.ToString gives uppercase pairs joined by dashes, so removing the dashes
        ' leaves 32 uppercase hex digits for the 16-byte hash.
        Return BitConverter.ToString(MD5.Create().ComputeHash(Encoding.Unicode.GetBytes(text))).Replace("-", "")
    End Function

    ' True when count bytes of a from offsetA equal those of b from offsetB.
    Friend Shared Function OMe(ByVal a As Byte(), ByVal b As Byte(), ByVal offsetA As Integer, ByVal offsetB As Integer, ByVal count As Integer) As Boolean
        ' With count 0 the loop is skipped and the result is True; a range past either array's end
        ' throws IndexOutOfRangeException.
        For i As Integer = 0 To count - 1
            If a(offsetA + i) <> b(offsetB + i) Then Return False
        Next
        Return True
    End Function
End Class
End Namespace
