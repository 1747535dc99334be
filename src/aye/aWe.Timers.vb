' These timer callbacks enforce license limits, each class handling one kind of limit. A heartbeat
' sends a random challenge to a license server and expects it back AES-decrypted; if no valid
' reply arrives within a set time, it marks the license as timed out. A one-shot callback and two
' periodic checkers, one for an expiry date and one for a day count, mark the license expired.
' They can then show a message, minimize the main window and call Ore(Ohe(), 1). Each class keeps
' its active instance in a shared field that its stop method disposes and clears. The two periodic
' checkers share the lock Hie and raise each other's counters.
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Threading
Imports System.Security.Cryptography
Imports Microsoft.Win32

Namespace aye
Partial Friend Class aWe
    Inherits System.ComponentModel.LicenseProvider

    Private Partial Class afe
        ''' <summary>
        ''' Shared reference to the active instance, cleared by kSeStop.
        ''' </summary>
        Friend Shared kse As afe
        Friend k0e As Timer
        ''' <summary>
        ''' Serialized with BitConverter into bytes 1–8 of each request, so the byte order follows
        ''' the machine.
        ''' </summary>
        Private kUe As ULong
        ''' <summary>
        ''' Appended to the request starting at offset 33.
        ''' </summary>
        Private kNe() As Byte
        ''' <summary>
        ''' Maximum number of seconds allowed since the last verified reply before the timeout path
        ''' runs.
        ''' </summary>
        Private koe As Integer
        Private kge As String
        ''' <summary>
        ''' Time of the last reply that passed the challenge check. Unless it is set before the
        ''' first tick, its default value makes the elapsed time huge, and the first call takes the
        ''' timeout path.
        ''' </summary>
        Private kIe As System.DateTime
        ''' <summary>
        ''' Written as 16 bytes at offsets 17–32 of the request.
        ''' </summary>
        Private kTe As Guid
        Private kueInfo As a6e

        ''' <summary>
        ''' Stops the timer
        ''' </summary>
        Public Sub kSeStop()
            ' The timer may never have been created, so it is disposed only when present.
            If Not k0e Is Nothing Then
                k0e.Dispose()
            End If
            kse = Nothing
        End Sub

        ''' <summary>
        ''' Heartbeat tick. It either expires the license after too long a silence, or sends one
        ''' challenge request and moves kIe forward on a valid reply.
        ''' </summary>
        Friend Sub kje(ByVal state As Object)
            ' For example, with koe = 60 and the last good reply 75 seconds ago, 75 > 60 and the
            ' license is marked as timed out.
            If (System.DateTime.Now - kIe).TotalSeconds > koe Then
                ' The timeout status is recorded differently by location: HDD through the a5e.aDe
                ' cast and mHe, ExternalAssembly through m8e.
                If aoe.ape.Epe().mVe() = IntelliLock.Licensing.LicenseLocation.HDD Then
                    CType(aoe.ape.Epe(), a5e.aDe).mHe(IntelliLock.Licensing.LicenseStatus.FloatingLicenseServerTimeout)
                End If
                If aoe.ape.Epe().mVe() = IntelliLock.Licensing.LicenseLocation.ExternalAssembly Then
                    aoe.ape.Epe().m8e(IntelliLock.Licensing.LicenseStatus.FloatingLicenseServerTimeout)
                End If
                ' The timer is stopped before bzr and kWe run, so no further heartbeats fire after
                ' a timeout.
                kSeStop()
                aoe.ape.bzr()
                kWe(kueInfo)
                Return
            End If
            ' Network, decryption and padding errors are all swallowed. kIe then stays unchanged,
            ' so repeated failures lead to the timeout path once koe seconds pass.
            Try
                Dim idBytes() As Byte = BitConverter.GetBytes(kUe)
                Dim rng As New RNGCryptoServiceProvider
                ' In VB the bound 7 gives an 8-byte array, filled with cryptographic random bytes
                ' on every tick.
                Dim challenge(7) As Byte
                rng.GetBytes(challenge)
                ' The upper bound 32 + n gives 33 + n bytes. Byte 0 is 1, bytes 1–8 hold the id,
                ' 9–16 the challenge, 17–32 the GUID, then kNe. A 10-byte kNe yields a 43-byte
                ' request.
                Dim request(32 + kNe.Length) As Byte
                request(0) = 1
                Array.Copy(idBytes, 0, request, 1, 8)
                Array.Copy(challenge, 0, request, 9, 8)
                Array.Copy(kTe.ToByteArray, 0, request, 17, 16)
                Array.Copy(kNe, 0, request, 33, kNe.Length)
                Dim client As New ateClient(kge)
                Dim response() As Byte = client.VVe(request)
                If Not response Is Nothing Then
                    ' Replies shorter than 8 bytes are ignored without moving kIe.
                    If response.Length >= 8 Then
                        Dim decrypted() As Byte = {}
                        Dim rijndael As RijndaelManaged
                        rijndael = New RijndaelManaged
                        rijndael.Mode = CipherMode.CBC
                        ' Rijndael in CBC mode with key Hue and IV Hee, using the default PKCS7
                        ' padding. A reply with bad padding throws at FlushFinalBlock and is
                        ' caught below.
                        Dim decryptor As ICryptoTransform = rijndael.CreateDecryptor(Hue, Hee)
                        Dim msDecrypt As New IO.MemoryStream
                        Dim csDecrypt As New System.Security.Cryptography.CryptoStream(msDecrypt, decryptor, System.Security.Cryptography.CryptoStreamMode.Write)
                        csDecrypt.Write(response, 0, response.Length)
                        csDecrypt.FlushFinalBlock()
                        decrypted = msDecrypt.ToArray
                        msDecrypt.Close()
                        csDecrypt.Close()
                        ' kIe is refreshed only when the plaintext is exactly 8 bytes and passes
                        ' OMe against this tick's challenge, with both offsets 0 and length 8.
                        If Not decrypted Is Nothing AndAlso decrypted.Length = 8 Then
                            If OMe(decrypted, challenge, 0, 0, 8) Then
                                kIe = System.DateTime.Now
                            End If
                        End If

                    End If
                End If
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Returns the current Process as Object. KBCe casts its argument back to Process, so it
        ''' must be given such an object.
        ''' </summary>
        Friend Shared Function KBOe() As Object
            Return Process.GetCurrentProcess()
        End Function

        Friend Shared Function KBCe(ByVal process As Object) As IntPtr
            Return CType(process, Process).MainWindowHandle
        End Function

        ''' <summary>
        ''' The argument is converted with CStr before ShowMessage receives it.
        ''' </summary>
        Friend Shared Sub KBbe(ByVal message As Object)
            ShowMessage(CStr(message))
        End Sub

    End Class

    ''' <summary>
    ''' One-shot expiry handler. Its callback disposes its own timer, records the expired status and
    ''' runs the optional end actions.
    ''' </summary>
    Private Class aee
        Friend Shared kne As aee
        Friend kMe As Timer
        Private licenseInfo As a6e
        Private ownerAssembly As Reflection.Assembly

        ''' <summary>
        ''' Stores the license definition and assembly after calling aTe.axe.SLV0fFIsptsZtjvFft17.
        ''' </summary>
        Public Sub New(ByVal license As a6e, ByVal assembly As Reflection.Assembly)
            aTe.axe.SLV0fFIsptsZtjvFft17()
            ownerAssembly = assembly
            licenseInfo = license
        End Sub

        ''' <summary>
        ''' Stops the timer
        ''' </summary>
        Public Sub kee()
            If Not kMe Is Nothing Then
                kMe.Dispose()
            End If
            kne = Nothing
        End Sub
        ''' <summary>
        ''' Disposing its own timer first means the callback acts once even if the timer was
        ''' periodic. If kMe is Nothing, the exception is swallowed.
        ''' </summary>
        Friend Sub kLe(ByVal state As Object)
            Try
                kMe.Dispose()
            Catch
            End Try
            Try
                ' A null licenseInfo or a false BQe gives EvaluationExpired; otherwise the status
                ' is FullVersionExpired.
                If Not licenseInfo Is Nothing AndAlso licenseInfo.BQe Then
                    aoe.ape.Epe().mZe(IntelliLock.Licensing.LicenseStatus.FullVersionExpired)
                Else
                    aoe.ape.Epe().mZe(IntelliLock.Licensing.LicenseStatus.EvaluationExpired)
                End If
                ' The status now returned by mFe is persisted through the location-specific
                ' method, mHe for HDD or m8e for ExternalAssembly.
                If aoe.ape.Epe().mVe() = IntelliLock.Licensing.LicenseLocation.HDD Then
                    aoe.ape.Epe().mHe(aoe.ape.Epe().mFe())
                End If
                If aoe.ape.Epe().mVe() = IntelliLock.Licensing.LicenseLocation.ExternalAssembly Then
                    aoe.ape.Epe().m8e(aoe.ape.Epe().mFe())
                End If
                ' licenseInfo is read here without a null check. A null value throws into the
                ' outer Catch after the status has already been set.
                If licenseInfo.VGe Then
                    ' The ade follow-up first fires after 90 seconds. Its callback disposes the
                    ' timer, so the 30-second period never repeats.
                    ade.kYe = New Timer(AddressOf New ade().kwe, Nothing, 90000, 30000)
                    If licenseInfo.VYe Then
                        Try
                            Oae(Process.GetCurrentProcess.MainWindowHandle, False)
                        Catch
                        End Try
                    End If
                    Dim s As String = licenseInfo.VZe
                    ShowMessage(s)
                End If
                ' The Ore(Ohe(), 1) call runs whether or not a message was shown.
                If licenseInfo.VYe Then
                    Try
                        Ore(Ohe(), 1)
                    Catch
                    End Try
                End If
            Catch
            End Try
        End Sub
    End Class

    ''' <summary>
    ''' Delayed follow-up scheduled by the expiry handlers. It runs Ore(Ohe(), 1) once.
    ''' </summary>
    Private Class ade
        Friend Shared kYe As Timer

        Public Sub New()
            aTe.axe.SLV0fFIsptsZtjvFft17()
        End Sub

        ''' <summary>
        ''' Disposes the shared timer before acting, so only the first tick has any effect.
        ''' </summary>
        Friend Sub kwe(ByVal state As Object)
            kYe.Dispose()
            Try
                Ore(Ohe(), 1)
            Catch
            End Try
        End Sub
    End Class


    ''' <summary>
    ''' Expiration-date checker. Each tick moves the recorded latest time forward, writes the
    ''' license data to three places and expires the license once that time reaches Voe.
    ''' </summary>
    Private Class aje

        Friend Shared kxe As aje
        Friend kPe As Timer
        ''' <summary>
        ''' Number of expired ticks that must occur before acting when VRe is set.
        ''' </summary>
        Friend kGe As Integer
        ''' <summary>
        ''' Count of expired ticks. aIe.kbe also raises it while this instance is active.
        ''' </summary>
        Friend kae As Integer
        Private licenseInfo As a6e
        Private licenseData As ave
        Private ownerType As Type
        ''' <summary>
        ''' Key data passed to Bwe each time the license data is serialized for storage.
        ''' </summary>
        Private keyPartA() As Byte = {}
        Private keyPartB() As Byte = {}

        ''' <summary>
        ''' Initializes the instance of the expiration date license class.
        ''' </summary>
        ''' <param name="license">The license definition</param>
        ''' <param name="data">The stored license data</param>
        ''' <param name="type">The type whose assembly holds the license</param>
        ''' <param name="keyA">The first part of the key data</param>
        ''' <param name="keyB">The second part of the key data</param>
        Public Sub New(ByVal license As a6e, ByVal data As ave, ByVal type As Type, ByVal keyA() As Byte, ByVal keyB() As Byte)
            aTe.axe.SLV0fFIsptsZtjvFft17()
            licenseInfo = license
            licenseData = data
            ownerType = type
            keyPartA = keyA
            keyPartB = keyB
        End Sub

        ''' <summary>
        ''' Stops the timer
        ''' </summary>
        Public Sub kce()
            If Not kPe Is Nothing Then
                kPe.Dispose()
            End If
            kxe = Nothing
        End Sub

        Friend Sub kve(ByVal state As Object)
            ' The lock Hie is shared with aIe.kbe, so the two checkers never write the same stores
            ' at once. The Finally releases it on every path, including Exit Sub.
            Monitor.Enter(Hie)
            Try
                ' Bve only moves forward. If the clock is set back, Bve keeps the later value and
                ' nothing is written, so the expiry compare below still uses the later time.
                If System.DateTime.Compare(System.DateTime.Now, licenseData.Bve) >= 0 Then
                    licenseData.Bve = System.DateTime.Now
                    Try
                        Dim keyRoot As String = aUe.HZe
                        Dim keyName As String = HYe & aXe.aVe.brq(18980)
                        Dim key As Microsoft.Win32.RegistryKey
                        ' LocalMachine is used when OPe returns true, otherwise CurrentUser. In
                        ' DEBUG builds the first open always uses CurrentUser.
                        Dim hive As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser
#If Not DEBUG Then
                        'this first access is possible without admin rights
                        If OPe() Then
                            hive = Microsoft.Win32.Registry.LocalMachine
                        End If
#End If
                        ' A read-only open checks whether the key exists; a missing key is created
                        ' under the hive chosen by OPe.
                        key = hive.OpenSubKey(keyRoot & keyName)
                        If key Is Nothing Then
                            hive = Microsoft.Win32.Registry.CurrentUser
                            If OPe() Then
                                hive = Microsoft.Win32.Registry.LocalMachine
                            End If
                            key = hive.CreateSubKey(keyRoot & keyName)
                        End If
                        hive = Microsoft.Win32.Registry.CurrentUser
#If Not DEBUG Then
                        If OPe() Then
                            hive = Microsoft.Win32.Registry.LocalMachine
                        End If
#End If
                        ' The key is reopened with write access because the earlier OpenSubKey
                        ' call returns a read-only key.
                        key = hive.OpenSubKey(keyRoot & keyName, True)
                        If Not key Is Nothing Then
                            ' The serialized data from Bwe is stored under the value name that
                            ' brq(18984) returns.
                            key.SetValue(aXe.aVe.brq(18984), licenseData.Bwe(keyPartA, keyPartB))
                            key.Close()
                        End If
                    Catch
                    End Try

                    ' A second copy, named Hwe, is written beside the assembly file, but only when
                    ' brt returns a path to an existing file. Each store has its own Try, so one
                    ' failure does not skip the others.
                    Try
                        If aXe.aVe.brt(ownerType.Assembly).ToString.Length > 0 AndAlso System.IO.File.Exists(aXe.aVe.brt(ownerType.Assembly).ToString()) Then
                            O7e(System.IO.Path.GetDirectoryName(aXe.aVe.brt(ownerType.Assembly).ToString), Hwe, licenseData.Bwe(keyPartA, keyPartB))
                        End If
                    Catch
                    End Try

                    Try
                        ' A third copy goes to CommonApplicationData; FileMode.Create truncates
                        ' any earlier file.
                        Dim stream As New IO.FileStream(System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData) & aUe.H8e & Hwe, IO.FileMode.Create, IO.FileAccess.ReadWrite)
                        ' The serialized text is written as UTF-16 bytes.
                        Dim buffer() As Byte = System.Text.Encoding.Unicode.GetBytes(licenseData.Bwe(keyPartA, keyPartB))
                        stream.Write(buffer, 0, buffer.Length)
                        stream.Close()
                    Catch
                    End Try
                End If

                ' This check runs on every tick, even when Bve was not updated above.
                If licenseData.Bve >= licenseInfo.Voe Then
                    ' The count checker's counter is raised too, so expiry seen by one checker
                    ' also counts toward the other.
                    If Not aIe.k4e Is Nothing Then
                        aIe.k4e.kZe += 1
                    End If
                    kae += 1
                    ' AndAlso binds tighter than OrElse. With VRe set, action is taken only when
                    ' kae equals kGe; for example, with kGe = 3 it happens on the third expired
                    ' tick. Without VRe, the first expired tick acts.
                    If licenseInfo.VRe AndAlso kGe = kae OrElse Not licenseInfo.VRe AndAlso kae > 0 Then
                        Try
                            If Not licenseInfo Is Nothing AndAlso licenseInfo.BQe Then
                                CType(aoe.ape.Epe(), a5e.aDe).mZe(IntelliLock.Licensing.LicenseStatus.FullVersionExpired)
                            Else
                                aoe.ape.Epe().mZe(IntelliLock.Licensing.LicenseStatus.EvaluationExpired)
                            End If
                            If aoe.ape.Epe().mVe() = IntelliLock.Licensing.LicenseLocation.HDD Then
                                CType(aoe.ape.Epe(), a5e.aDe).mHe(aoe.ape.Epe().mFe())
                            End If
                            If CType(aoe.ape.Epe(), a5e.aDe).mVe() = IntelliLock.Licensing.LicenseLocation.ExternalAssembly Then
                                CType(aoe.ape.Epe(), a5e.aDe).m8e(CType(aoe.ape.Epe(), a5e.aDe).mFe())
                            End If
                            ' The timer is disposed before the message, so no further ticks run
                            ' once the action starts.
                            kPe.Dispose()
                            If licenseInfo.Vxe Then
                                Dim s As String = licenseInfo.V4e
                                ' The placeholders HzeDate and Ble become the expiry date and the
                                ' current time.
                                s = s.Replace(aUe.HzeDate, licenseInfo.Voe.ToString)
                                s = s.Replace(aUe.Ble, System.DateTime.Now.ToString)
                                ' The follow-up is scheduled before the message is shown, so its
                                ' 90-second delay starts counting then.
                                If licenseInfo.VYe Then
                                    ade.kYe = New Timer(AddressOf New ade().kwe, Nothing, 90000, 30000)
                                    Try
                                        Oae(Process.GetCurrentProcess.MainWindowHandle, False)
                                    Catch
                                    End Try
                                End If
                                ShowMessage(s)
                            End If
                            If licenseInfo.VYe Then
                                Try
                                    Ore(Ohe(), 1)
                                Catch
                                End Try
                                Exit Sub
                            End If
                        Catch
                        End Try
                    End If
                End If
            Finally
                Monitor.Exit(Hie)
            End Try
        End Sub
    End Class

    Private Partial Class aIe

        ''' <summary>
        ''' Day-count checker. Each tick adds the whole days since the stored date, writes the data
        ''' to the same three stores as aje and expires the license once the total exceeds VUe.
        ''' </summary>
        Friend Shared k4e As aIe
        Friend k2e As Timer
        Private kye As a6e
        Private kDe As ave
        ''' <summary>
        ''' Threshold compared with kZe when VRe is set; kZe counts expired ticks and is also raised
        ''' by aje.kve.
        ''' </summary>
        Friend kFe As Integer
        Friend kZe As Integer
        Private k7e As Type
        Private kOe() As Byte = {}
        Private k8e() As Byte = {}

        ''' <summary>
        ''' Initializes the instance of the count license class.
        ''' </summary>
        ''' <param name="license">The license definition</param>
        ''' <param name="data">The stored license data</param>
        ''' <param name="type">The type whose assembly holds the license</param>
        ''' <param name="keyA">The first part of the key data</param>
        ''' <param name="keyB">The second part of the key data</param>
        Public Sub New(ByVal license As a6e, ByVal data As ave, ByVal type As Type, ByVal keyA() As Byte, ByVal keyB() As Byte)
            aTe.axe.SLV0fFIsptsZtjvFft17()
            kye = license
            kDe = data
            k7e = type
            kOe = keyA
            k8e = keyB
        End Sub

        ''' <summary>
        ''' Stops the timer
        ''' </summary>
        Public Sub kqe()
            If Not k2e Is Nothing Then
                k2e.Dispose()
            End If
            k4e = Nothing
        End Sub

        Friend Sub kbe(ByVal state As Object)
            Dim previousDays As Integer
            Dim today As DateTime
            Monitor.Enter(Hie)
            Try
                previousDays = kDe.BKe

                ' True when whole days have passed since Bxe. For example, BKe = 4 and Bxe three
                ' days ago gives 4 ≠ 7, so BKe becomes 7. Math.Abs makes a backward clock change
                ' add days too, and 23 hours still counts as 0 days.
                If previousDays <> kDe.BKe + Math.Abs(System.DateTime.Now.Subtract(kDe.Bxe).Days) Then
                    kDe.BKe += Math.Abs(System.DateTime.Now.Subtract(kDe.Bxe).Days)
                    ' The stored date is set to today's midnight, so the next tick counts whole
                    ' days from the start of today.
                    today = New DateTime(DateTime.Now.Year, DateTime.Now.Month, DateTime.Now.Day)
                    kDe.Bxe = today
                    ' The new day total is passed to dNe.
                    aoe.ape.Epe().dNe(kDe.BKe)
                    Try
                        Dim keyRoot As String = aUe.HZe
                        Dim keyName As String = HYe & aXe.aVe.brq(18988)
                        Dim key As Microsoft.Win32.RegistryKey
                        Dim hive As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser
#If Not DEBUG Then
                        'this first access is possible without admin rights
                        If OPe() Then
                            hive = Microsoft.Win32.Registry.LocalMachine
                        End If
#End If
                        key = hive.OpenSubKey(keyRoot & keyName)
                        If key Is Nothing Then
                            hive = Microsoft.Win32.Registry.CurrentUser
                            If OPe() Then
                                hive = Microsoft.Win32.Registry.LocalMachine
                            End If
                            key = hive.CreateSubKey(keyRoot & keyName)
                        End If
                        hive = Microsoft.Win32.Registry.CurrentUser
#If Not DEBUG Then
                        If OPe() Then
                            hive = Microsoft.Win32.Registry.LocalMachine
                        End If
#End If
                        key = hive.OpenSubKey(keyRoot & keyName, True)
                        If Not key Is Nothing Then
                            ' The value name here comes from brq(18992), separate from the one aje
                            ' writes.
                            key.SetValue(aXe.aVe.brq(18992), kDe.Bwe(kOe, k8e))
                            key.Close()
                        End If
                    Catch
                    End Try

                    Try
                        If aXe.aVe.brt(k7e.Assembly).ToString().Length > 0 AndAlso System.IO.File.Exists(aXe.aVe.brt(k7e.Assembly).ToString()) Then
                            O7e(System.IO.Path.GetDirectoryName(aXe.aVe.brt(k7e.Assembly).ToString()), Hwe, kDe.Bwe(kOe, k8e))
                        End If
                    Catch
                    End Try

                    Try
                        Dim stream As New IO.FileStream(System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData) & aUe.H8e & Hwe, IO.FileMode.Create, IO.FileAccess.ReadWrite)
                        Dim buffer() As Byte = System.Text.Encoding.Unicode.GetBytes(kDe.Bwe(kOe, k8e))
                        stream.Write(buffer, 0, buffer.Length)
                        stream.Close()
                    Catch
                    End Try
                End If

                ' For example, with VUe = 30 the license expires once 31 days have been counted.
                If kDe.BKe > kye.VUe Then
                    Dim message As String
                    If Not aje.kxe Is Nothing Then
                        aje.kxe.kae += 1
                    End If
                    kZe += 1
                    ' Same rule as in aje: with VRe set, action is taken only on the tick where
                    ' kZe equals kFe; otherwise it happens on the first expired tick.
                    If kye.VRe AndAlso kFe = kZe OrElse Not kye.VRe AndAlso kZe > 0 Then
                        Try
                            If Not kye Is Nothing AndAlso kye.BQe Then
                                CType(aoe.ape.Epe(), a5e.aDe).mZe(IntelliLock.Licensing.LicenseStatus.FullVersionExpired)
                            Else
                                aoe.ape.Epe().mZe(IntelliLock.Licensing.LicenseStatus.EvaluationExpired)
                            End If
                            If aoe.ape.Epe().mVe() = IntelliLock.Licensing.LicenseLocation.HDD Then
                                CType(aoe.ape.Epe(), a5e.aDe).mHe(aoe.ape.Epe().mFe())
                            End If
                            If CType(aoe.ape.Epe(), a5e.aDe).mVe() = IntelliLock.Licensing.LicenseLocation.ExternalAssembly Then
                                ' For an external-assembly license, KJDe receives the status from
                                ' mFe.
                                KJDe(aoe.ape.Epe(), CType(aoe.ape.Epe(), a5e.aDe).mFe())
                            End If
                            KJte(k2e)
                            If kye.Vve Then
                                ' In this branch BKe exceeds VUe, so remaining is always clamped
                                ' to 0.
                                Dim remaining As Integer = kye.VUe - kDe.BKe
                                If remaining < 0 Then
                                    remaining = 0
                                End If
                                message = kye.Vbe
                                ' The placeholders H1e, Hte and HEe become the days used, the
                                ' allowed days and the remaining days.
                                message = message.Replace(aUe.H1e, (kDe.BKe).ToString)
                                message = message.Replace(aUe.Hte, (kye.VUe).ToString)
                                message = message.Replace(aUe.HEe, (remaining).ToString)
                                If kye.VYe Then
                                    ade.kYe = New Timer(AddressOf New ade().kwe, Nothing, 90000, 30000)
                                    Try
                                        Oae(Process.GetCurrentProcess.MainWindowHandle, False)
                                    Catch
                                    End Try
                                End If
                                ShowMessage(message)
                            End If
                            If kye.VYe Then
                                Try
                                    Ore(Ohe(), 1)
                                Catch
                                End Try
                                ' Exit Sub still runs the Finally below, so Hie is released.
                                Exit Sub
                            End If
                        Catch
                        End Try
                    End If
                End If
            Finally
                Monitor.Exit(Hie)
            End Try
        End Sub
    End Class

End Class
End Namespace
