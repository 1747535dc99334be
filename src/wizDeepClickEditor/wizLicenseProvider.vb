' Implements a component license provider whose nested types keep an evaluation counter, persist
' it, mark the license expired, and sign or verify data with a self-contained RSA key. On each
' tick of a license-check timer, the callback takes a shared lock and increments the query counter
' on the current license object. It then writes an encoded state string to the registry, to a
' profile file beside the assembly and to a file under the common application data folder. Once
' the counter reaches the license's limit, it marks the license expired, stops its own timer and
' may show a message. The RSA class loads keys from XML or RSAParameters and builds and checks
' PKCS #1 v1.5 padded blocks around raw modular exponentiation, while small shared wrappers take
' Object arguments and cast them, so a wrong type surfaces as an InvalidCastException at the call
' site.
#Region "Option Statements"

Option Explicit On
Option Strict On

#End Region

#Region "Imports Statements"

Imports System
Imports System.IO
Imports System.ComponentModel
Imports System.Threading

#Region "Security Imports"

Imports System.Security
Imports System.Security.Cryptography
Imports System.Security.Cryptography.X509Certificates
Imports System.Text
Imports System.Xml


#End Region

#End Region

Namespace aye

#Region "LicenseProvider Class"

    Partial Friend Class aWe
        Inherits LicenseProvider

#Region "Classes"

#Region "License Class"

        ''' <summary>
        ''' A minimal License object that carries a key string: LicenseKey returns exactly the
        ''' string the constructor received, and Dispose does nothing.
        ''' </summary>
        Private Class License
            Inherits System.ComponentModel.License

            Dim _instance As Object
            Dim _licensestring As String

            Public Sub New(ByVal instance As Object, ByVal licensestring As String)
                aTe.axe.SLV0fFIsptsZtjvFft17()
                _instance = instance
                _licensestring = licensestring
            End Sub

            Public Overrides ReadOnly Property LicenseKey() As String
                Get
                    Return _licensestring
                End Get
            End Property

            Public Overrides Sub Dispose()
            End Sub
        End Class

#End Region

#Region "License Status Helper Class"

        Partial Private Class LicenseStatusHelper

            ''' <summary>
            ''' Casts to a5e.aDe and forwards the status through m8e, so any other object type
            ''' throws InvalidCastException instead of being ignored. The timer callback makes the
            ''' same m8e call inline for licenses in an external assembly.
            ''' </summary>
            Friend Shared Sub UpdateLicenseStatus(ByVal license As Object, ByVal status As IntelliLock.Licensing.LicenseStatus)
                CType(license, a5e.aDe).m8e(status)
            End Sub

            ''' <summary>
            ''' Takes Object so callers need no cast. A non-Timer argument throws
            ''' InvalidCastException, and Nothing throws NullReferenceException at Dispose.
            ''' </summary>
            Friend Shared Sub DisposeTimer(ByVal timer As Object)
                CType(timer, System.Threading.Timer).Dispose()
            End Sub

        End Class

#End Region

#Region "TimerClass"

        Partial Private Class LicenseCheckTimerClass

            ''' <summary>
            ''' Shared slot for the current instance. Dispose sets it to Nothing, so code that reads
            ''' it after disposal must expect Nothing.
            ''' </summary>
            Friend Shared _instance As LicenseCheckTimerClass
            ''' <summary>
            ''' The timer this class stops. The callback disposes it once the counter reaches the
            ''' limit, and Dispose disposes it if it is set.
            ''' </summary>
            Friend tmrQueryLicense As System.Threading.Timer

            Private _LicenseObject As a6e
            Private _XMLLicenseObject As ave
            Private _ParentType As Type
            ''' <summary>
            ''' Both identifier arrays start empty rather than Nothing. The constructor replaces
            ''' them with the caller's arrays, and every encoded state string passes this pair to
            ''' Bwe.
            ''' </summary>
            Private _ComputerIdentifier() As Byte = New Byte(-1) {}
            Private _ComputerIdentifier_Check() As Byte = New Byte(-1) {}


            ''' <summary>
            ''' Safe to call with no timer set. It clears the shared _instance even when this object
            ''' is not the one stored there.
            ''' </summary>
            Public Sub Dispose()

                If Not (tmrQueryLicense Is Nothing) Then
                    DisposeTimer(tmrQueryLicense)
                End If

                _instance = Nothing

            End Sub


            ''' <summary>
            ''' The arrays are stored by reference, not copied, so later changes by the caller show
            ''' up in the values the callback writes.
            ''' </summary>
            Public Sub New(ByVal LicenseObject As a6e, _
                           ByVal XMLLicenseObject As ave, _
                           ByVal ParentType As Type, _
                           ByVal ComputerIdentifier() As Byte, _
                           ByVal ComputerIdentifier_Check() As Byte)

                aTe.axe.SLV0fFIsptsZtjvFft17()
                KJle(Me)

                _LicenseObject = LicenseObject
                _XMLLicenseObject = XMLLicenseObject
                _ParentType = ParentType

                _ComputerIdentifier = ComputerIdentifier
                _ComputerIdentifier_Check = ComputerIdentifier_Check

            End Sub


            ''' <summary>
            ''' Runs on each tick with an unused state argument. Under the lock it bumps the
            ''' counter, then tries three persistence targets, each in its own Try that swallows
            ''' errors, so a failed registry or file write never stops the others or the expiry
            ''' check that follows.
            ''' </summary>
            Friend Sub QueryLiceneCallback(ByVal state As Object)

                Dim _LicenseKey As String
                Dim _CodeAccessLicenseKey As String
                Dim theKey As Microsoft.Win32.RegistryKey
                Dim _RegistryKey As Microsoft.Win32.RegistryKey

                Dim oFileStream As System.IO.FileStream

                Dim b() As Byte

                Dim iEvalLeftDay As Integer
                Dim strMessage As String
                Dim lockObject As Object

                ' The lock is taken before the Try so that Monitor.Exit in Finally runs only for a
                ' lock actually held. Sharing Hie serializes overlapping ticks with each other and
                ' with any other code that locks it.
                lockObject = wizLicenseProvider.Hie
                EnterLock(lockObject)
                Try

                    ' Increments first so that every persisted copy below already holds the new
                    ' count. SetQueryCount mirrors the count onto the current license object.
                    _XMLLicenseObject.Bae += 1
                    SetQueryCount(GetCurrentLicense(), _XMLLicenseObject.Bae)

                    Try

                        ' The subkey path is aUe.HZe followed by HYe and a fixed name from
                        ' brq(18996). ConcatStrings and the & operator give the same text, so the
                        ' open, the create and the reopen all address one key.
                        _LicenseKey = wizLicenseProvider.aUe.HZe
                        _CodeAccessLicenseKey = CStr(ConcatStrings(wizLicenseProvider.HYe, aXe.aVe.brq(18996)))

                        ' OPe chooses the hive: LocalMachine when it returns True, otherwise
                        ' CurrentUser. The choice is repeated before each registry step.
                        theKey = Microsoft.Win32.Registry.CurrentUser
                        If wizLicenseProvider.OPe() Then theKey = Microsoft.Win32.Registry.LocalMachine
                        ' This first open is read-only and only tests whether the key exists.
                        ' OpenSubKey returns Nothing for a missing key, which triggers
                        ' CreateSubKey.
                        _RegistryKey = CType(OpenRegistryKey(theKey, _LicenseKey & _CodeAccessLicenseKey, False), Microsoft.Win32.RegistryKey)
                        If _RegistryKey Is Nothing Then
                            theKey = Microsoft.Win32.Registry.CurrentUser
                            If wizLicenseProvider.OPe() Then theKey = Microsoft.Win32.Registry.LocalMachine
                            _RegistryKey = CType(CreateRegistryKey(theKey, ConcatStrings(_LicenseKey, _CodeAccessLicenseKey)), Microsoft.Win32.RegistryKey)
                        End If

                        theKey = Microsoft.Win32.Registry.CurrentUser
                        If wizLicenseProvider.OPe() Then theKey = Microsoft.Win32.Registry.LocalMachine
                        ' Reopened writable because SetValue needs a writable handle.
                        _RegistryKey = CType(OpenRegistryKey(theKey, _LicenseKey & _CodeAccessLicenseKey, True), Microsoft.Win32.RegistryKey)
                        If Not (_RegistryKey Is Nothing) Then
                            ' The value named by brq(19000) receives the string that Bwe builds
                            ' from the license state and both identifier arrays. The same Bwe
                            ' output also feeds the profile file and, through GetRegistryString,
                            ' the data file.
                            _RegistryKey.SetValue(aXe.aVe.brq(19000), _XMLLicenseObject.Bwe(_ComputerIdentifier, _ComputerIdentifier_Check))
                            _RegistryKey.Close()
                        End If

                    Catch

                    End Try

                    Dim _assemblyLocation As String

                    Try
                        ' The profile value is written only when the assembly location is
                        ' non-empty and names an existing file. It goes into that file's directory
                        ' under the name Hwe, so an assembly with an empty location skips this
                        ' step.
                        If GetAssemblyLocation(_ParentType.Assembly).ToString.Length > 0 Then
                            If FileExists(GetAssemblyLocation(_ParentType.Assembly).ToString) Then
                                _assemblyLocation = CStr(GetDirectoryName(aXe.aVe.brt(_ParentType.Assembly).ToString))
                                Call WriteProfileValue(_assemblyLocation, wizLicenseProvider.Hwe, _XMLLicenseObject.Bwe(_ComputerIdentifier, _ComputerIdentifier_Check))
                            End If

                        End If
                    Catch
                    End Try

                    Try

                        ' FileMode.Create truncates any existing file, so each tick replaces the
                        ' whole contents. The path joins the common application data folder
                        ' directly with aUe.H8e and Hwe, and no separator is added here.
                        oFileStream = New System.IO.FileStream(CStr(GetFolderPath(Environment.SpecialFolder.CommonApplicationData)) & wizLicenseProvider.aUe.H8e & wizLicenseProvider.Hwe, IO.FileMode.Create, IO.FileAccess.ReadWrite)
                        ' Encoding.Unicode stores the text as UTF-16 and GetBytes writes no byte
                        ' order mark, so any reader must decode the file the same way.
                        b = System.Text.Encoding.Unicode.GetBytes(CStr(GetRegistryString(_XMLLicenseObject, _ComputerIdentifier, _ComputerIdentifier_Check)))
                        oFileStream.Write(b, 0, b.Length)
                        CloseStream(oFileStream)

                    Catch

                    End Try

                    ' Expiry test: with a limit Vee of 30, the 30th tick makes Bae 30 and enters
                    ' this block. Earlier ticks only persist the count.
                    If _XMLLicenseObject.Bae >= _LicenseObject.Vee Then

                        ' BQe picks which expired status the current license gets:
                        ' FullVersionExpired when BQe is set, otherwise EvaluationExpired.
                        If (Not _LicenseObject Is Nothing) AndAlso (_LicenseObject.BQe) Then
                            aoe.ape.Epe().mZe(IntelliLock.Licensing.LicenseStatus.FullVersionExpired)
                        Else
                            aoe.ape.Epe().mZe(IntelliLock.Licensing.LicenseStatus.EvaluationExpired)
                        End If

                        ' For a license located on HDD, the status just set is read back and
                        ' written through SetLicenseState. For one in an external assembly, it is
                        ' pushed through m8e, the same call UpdateLicenseStatus makes.
                        If GetLicenseLocation(aoe.ape.Epe()) = IntelliLock.Licensing.LicenseLocation.HDD Then SetLicenseState(aoe.ape.Epe(), GetLicenseState(aoe.ape.Epe()))
                        If GetLicenseLocation(GetCurrentLicense()) = IntelliLock.Licensing.LicenseLocation.ExternalAssembly Then CType(GetCurrentLicense(), a5e.aDe).m8e(GetLicenseState(aoe.ape.Epe()))

                        ' stop querying the license
                        DisposeTimer(tmrQueryLicense)

                        ' V6e gates the user message. Days left are the limit minus the count,
                        ' clamped at zero: a limit of 30 and a count of 32 give -2, which is shown
                        ' as 0.
                        If _LicenseObject.V6e Then

                            iEvalLeftDay = _LicenseObject.Vee - _XMLLicenseObject.Bae
                            If iEvalLeftDay < 0 Then
                                iEvalLeftDay = 0
                            End If

                            ' The VFe template has three placeholders replaced in turn: aUe.BWe
                            ' with the count, aUe.BSe with the limit and aUe.HQe with the days
                            ' left. String.Replace replaces every occurrence and is
                            ' case-sensitive.
                            strMessage = Me._LicenseObject.VFe
                            strMessage = CStr(ReplaceText(strMessage, wizLicenseProvider.aUe.BWe, _XMLLicenseObject.Bae.ToString()))
                            strMessage = strMessage.Replace(wizLicenseProvider.aUe.BSe, _LicenseObject.Vee.ToString())
                            strMessage = strMessage.Replace(wizLicenseProvider.aUe.HQe, iEvalLeftDay.ToString())

                            If Me._LicenseObject.VYe Then

                                ' A second timer, running ade.kwe, first fires 90 seconds later
                                ' and then every 30 seconds. Its reference is kept in the shared
                                ' ade.kYe, so the timer stays reachable and is not collected.
                                wizLicenseProvider.ade.kYe = New System.Threading.Timer(AddressOf New wizLicenseProvider.ade().kwe, Nothing, 90000, 30000)

                                Try
                                    ' Passes the current process's main window handle to Oae with
                                    ' False; the handle is IntPtr.Zero when the process has no
                                    ' main window. Failures here are ignored.
                                    wizLicenseProvider.Oae(GetMainWindowHandle(GetCurrentProcessObject()), False)
                                Catch
                                End Try

                            End If

                            ' The message is shown only after the VYe steps, so the second timer
                            ' is already running when it appears.
                            wizLicenseProvider.ShowMessage(strMessage)

                        End If

                        ' VYe also triggers Ore with the value from Ohe and 1, whether or not V6e
                        ' allowed a message. Errors here are swallowed too.
                        If Me._LicenseObject.VYe Then
                            Try
                                wizLicenseProvider.Ore(wizLicenseProvider.Ohe(), 1)
                            Catch

                            End Try
                        End If


                    End If

                Finally

                    ' Released in Finally so that an exception from the expiry block cannot leave
                    ' the lock held for later ticks.
                    Monitor.Exit(lockObject)

                End Try

            End Sub

            ''' <summary>
            ''' Same cast-and-dispose as LicenseStatusHelper.DisposeTimer; the callback calls this
            ''' copy.
            ''' </summary>
            Friend Shared Sub DisposeTimer(ByVal timer As Object)
                CType(timer, System.Threading.Timer).Dispose()
            End Sub

            Friend Shared Sub EnterLock(ByVal lockObject As Object)
                Monitor.Enter(lockObject)
            End Sub

            ''' <summary>
            ''' The current license object is fetched from aoe.ape.Epe() on every call, not cached,
            ''' so each use in the callback sees whatever Epe returns at that moment.
            ''' </summary>
            Friend Shared Function GetCurrentLicense() As Object
                Return aoe.ape.Epe()
            End Function

            ''' <summary>
            ''' Casts to a5e.aDe and passes the count to dKe. Any other type throws
            ''' InvalidCastException.
            ''' </summary>
            Friend Shared Sub SetQueryCount(ByVal license As Object, ByVal count As Integer)
                CType(license, a5e.aDe).dKe(count)
            End Sub

            ''' <summary>
            ''' CStr of Nothing gives Nothing, which String.Concat treats as empty, so a missing
            ''' part yields just the other part.
            ''' </summary>
            Friend Shared Function ConcatStrings(ByVal first As Object, ByVal second As Object) As Object
                Return String.Concat(CStr(first), CStr(second))
            End Function

            ''' <summary>
            ''' OpenSubKey returns Nothing when the subkey is absent. The callback relies on that to
            ''' decide whether to create it.
            ''' </summary>
            Friend Shared Function OpenRegistryKey(ByVal key As Object, ByVal name As Object, ByVal writable As Boolean) As Object
                Return CType(key, Microsoft.Win32.RegistryKey).OpenSubKey(CStr(name), writable)
            End Function

            ''' <summary>
            ''' CreateSubKey creates the subkey, or opens it for writing if it already exists.
            ''' </summary>
            Friend Shared Function CreateRegistryKey(ByVal key As Object, ByVal name As Object) As Object
                Return CType(key, Microsoft.Win32.RegistryKey).CreateSubKey(CStr(name))
            End Function

            ''' <summary>
            ''' Returns whatever brt yields for the assembly. Callers call ToString on the result,
            ''' so a Nothing result would throw NullReferenceException there.
            ''' </summary>
            Friend Shared Function GetAssemblyLocation(ByVal assembly As Object) As Object
                Return aXe.aVe.brt(assembly)
            End Function

            Friend Shared Function FileExists(ByVal fileName As Object) As Boolean
                Return System.IO.File.Exists(CStr(fileName))
            End Function

            Friend Shared Function GetDirectoryName(ByVal fileName As Object) As Object
                Return System.IO.Path.GetDirectoryName(CStr(fileName))
            End Function

            ''' <summary>
            ''' Converts all three arguments with CStr and returns O7e's UInteger result unchanged.
            ''' </summary>
            Friend Shared Function WriteProfileValue(ByVal folder As Object, ByVal fileName As Object, ByVal value As Object) As UInteger
                Return wizLicenseProvider.O7e(CStr(folder), CStr(fileName), CStr(value))
            End Function

            Friend Shared Function GetFolderPath(ByVal folder As System.Environment.SpecialFolder) As Object
                Return System.Environment.GetFolderPath(folder)
            End Function

            ''' <summary>
            ''' Produces the same string as the _XMLLicenseObject.Bwe calls used for the registry
            ''' and profile targets, reached through casts from Object.
            ''' </summary>
            Friend Shared Function GetRegistryString(ByVal license As Object, ByVal computerIdentifier As Object, ByVal computerIdentifierCheck As Object) As Object
                Return CType(license, ave).Bwe(CType(computerIdentifier, Byte()), CType(computerIdentifierCheck, Byte()))
            End Function

            Friend Shared Sub CloseStream(ByVal stream As Object)
                CType(stream, System.IO.Stream).Close()
            End Sub

            ''' <summary>
            ''' GetLicenseLocation, GetLicenseState and SetLicenseState each cast to a5e.aDe and
            ''' call mVe, mFe and mHe respectively.
            ''' </summary>
            Friend Shared Function GetLicenseLocation(ByVal license As Object) As IntelliLock.Licensing.LicenseLocation
                Return CType(license, a5e.aDe).mVe()
            End Function

            Friend Shared Function GetLicenseState(ByVal license As Object) As IntelliLock.Licensing.LicenseStatus
                Return CType(license, a5e.aDe).mFe()
            End Function

            Friend Shared Sub SetLicenseState(ByVal license As Object, ByVal status As IntelliLock.Licensing.LicenseStatus)
                CType(license, a5e.aDe).mHe(status)
            End Sub

            ''' <summary>
            ''' Plain String.Replace: every occurrence of oldValue is replaced, and the match is
            ''' case-sensitive.
            ''' </summary>
            Friend Shared Function ReplaceText(ByVal text As Object, ByVal oldValue As Object, ByVal newValue As Object) As Object
                Return CStr(text).Replace(CStr(oldValue), CStr(newValue))
            End Function

            Friend Shared Function GetCurrentProcessObject() As Object
                Return System.Diagnostics.Process.GetCurrentProcess()
            End Function

            ''' <summary>
            ''' MainWindowHandle is IntPtr.Zero for a process that has no main window.
            ''' </summary>
            Friend Shared Function GetMainWindowHandle(ByVal process As Object) As IntPtr
                Return CType(process, System.Diagnostics.Process).MainWindowHandle
            End Function

        End Class

#End Region

#Region "Licensed Component Class"

        ''' <summary>
        ''' The attribute tells LicenseManager to obtain licenses for this class from
        ''' wizLicenseProvider.
        ''' </summary>
        <LicenseProviderAttribute(GetType(wizLicenseProvider))> _
        Private Class LicensedComponent

            Private Sub ValidateLicense()
                ' The type is resolved from the handle that aOe.are returns for the given number,
                ' then validated through ValidateType.
                ValidateType(Type.GetTypeFromHandle(aOe.are.e53w34m968awCm9P85taUZe(33554667)))
            End Sub

            Public Sub New()
                aTe.axe.SLV0fFIsptsZtjvFft17()
            End Sub

            ''' <summary>
            ''' LicenseManager.Validate throws LicenseException when no valid license is granted, so
            ''' a caller continues only when a license exists.
            ''' </summary>
            Friend Shared Sub ValidateType(ByVal componentType As Type)
                LicenseManager.Validate(componentType)
            End Sub

        End Class

#End Region

#Region "wizRSA Class"

        Partial Friend Class wizRSA
            Inherits RSA

            ' Members
            Const PROV_RSA_FULL As Integer = 1
            Const PROV_RSA_SIG As Integer = 2
            ' Static byte arrays to hold the ASN.1 padding (DigestInfo prefix) for the MD hashes and for
            ' SHA-1; byte 13 of the MD one, the algorithm number, is 0 here and set per hash.
            Shared rgbPKCS1_MD_PADDING() As Byte = {&H30, &H20, &H30, &HC, &H6, &H8, &H2A, &H86, &H48, &H86, &HF7, &HD, &H2, 0, &H5, &H0, &H4, &H10}
            Shared rgbPKCS1_SHA1_PADDING() As Byte = {&H30, &H21, &H30, &H9, &H6, &H5, &H2B, &HE, &H3, &H2, &H1A, &H5, &H0, &H4, &H14}
            ' The size of the key we will use, in bytes
            Private KeySizeValue As Integer
            ' Key information is held in the following 8 big integer values
            Private mod_n As age ' modulus
            Private exp_e As age ' exponent
            Private sig_d As age ' private exponent
            Private sig_p As age ' first prime factor
            Private sig_q As age ' second prime factor
            Private sig_dP As age ' result of sig_d mod (p - 1)
            Private sig_dQ As age ' result of sig_d mod (q - 1)
            Private sig_qInv As age ' result of inverse of sig_q mod sig_p

            ' Constructors
            Public Sub New()
                aTe.axe.SLV0fFIsptsZtjvFft17()
                KJze(Me)
                ' The default key size is 256 bytes, a 2048-bit modulus. Every raw block must be
                ' exactly this long.
                KeySizeValue = 256
            End Sub
            Public Sub New(ByVal keySizeInBits As Integer)
                aTe.axe.SLV0fFIsptsZtjvFft17()
                KJze(Me)
                ' Integer division truncates: 1024 bits gives 128 bytes, and 1020 bits gives 127.
                KeySizeValue = keySizeInBits \ 8 ' KeySizeValue is in bytes
            End Sub

            ''' <summary>
            ''' All eight key parts are cleared first, so an element missing from the XML leaves its
            ''' field Nothing and no part of a key from an earlier call survives.
            ''' </summary>
            Public Overrides Sub FromXmlString(ByVal xmlString As String)
                Dim reader As New XmlTextReader(New StringReader(xmlString))
                Dim nodeType As XmlNodeType

                ' With no resolver, references to external resources in the XML are not fetched.
                reader.XmlResolver = Nothing

                mod_n = Nothing
                exp_e = Nothing
                sig_d = Nothing
                sig_p = Nothing
                sig_q = Nothing
                sig_dP = Nothing
                sig_dQ = Nothing
                sig_qInv = Nothing

                Do
                    ' MoveToContent skips whitespace, comments and declarations. It returns None
                    ' at the end of input, which is the only normal exit from the loop.
                    nodeType = reader.MoveToContent()
                    Select Case nodeType
                        Case XmlNodeType.None
                            Return
                        Case XmlNodeType.Element
                            Dim strName As String = reader.Name
                            ' Each element name is tried against the field names in turn, and the
                            ' first match fills its field. The enclosing element matches none and
                            ' goes to ReadElementText, where ReadString stops at its first child
                            ' element.
                            If Not ReadBigInteger(reader, strName, aXe.aVe.brq(19004), mod_n) Then
                                If Not ReadBigInteger(reader, strName, aXe.aVe.brq(19008), exp_e) Then
                                    If Not ReadBigInteger(reader, strName, aXe.aVe.brq(19012), sig_p) Then
                                        If Not ReadBigInteger(reader, strName, aXe.aVe.brq(19016), sig_q) Then
                                            If Not ReadBigInteger(reader, strName, aXe.aVe.brq(19020), sig_dP) Then
                                                If Not ReadBigInteger(reader, strName, aXe.aVe.brq(19024), sig_dQ) Then
                                                    If Not ReadBigInteger(reader, strName, aXe.aVe.brq(19028), sig_qInv) Then
                                                        If Not ReadBigInteger(reader, strName, aXe.aVe.brq(19032), sig_d) Then
                                                            ' An element that we don't understand: read past its text.
                                                            ReadElementText(reader)
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        ' After ReadString, the reader sits on the element's closing tag, which
                        ' this case consumes. The enclosing element's closing tag is consumed the
                        ' same way.
                        Case XmlNodeType.EndElement
                            reader.ReadEndElement()
                        ' Any other content node, such as text outside a known element or CDATA,
                        ' rejects the whole string.
                        Case Else
                            Throw New ArgumentException()
                    End Select
                Loop
            End Sub

            ''' <summary>
            ''' Modulus and exponent are always converted, but each private part only when present.
            ''' A public-only RSAParameters therefore leaves sig_d Nothing, and RawDecrypt, SignHash
            ''' and Decrypt then throw.
            ''' </summary>
            Public Overrides Sub ImportParameters(ByVal RSAp As RSAParameters)
                mod_n = New age(RSAp.Modulus)
                exp_e = New age(RSAp.Exponent)
                sig_p = If(IsSameObject(RSAp.P, Nothing), Nothing, New age(RSAp.P))
                sig_q = If(IsSameObject(RSAp.Q, Nothing), Nothing, New age(RSAp.Q))
                sig_dP = If(IsSameObject(RSAp.DP, Nothing), Nothing, New age(RSAp.DP))
                sig_dQ = If(IsSameObject(RSAp.DQ, Nothing), Nothing, New age(RSAp.DQ))
                sig_qInv = If(IsSameObject(RSAp.InverseQ, Nothing), Nothing, New age(RSAp.InverseQ))
                sig_d = If(IsSameObject(RSAp.D, Nothing), Nothing, New age(RSAp.D))
            End Sub

            ''' <summary>
            ''' Public parts are always exported in the byte form from bxn; private parts are
            ''' exported only when includePrivateParams is True.
            ''' </summary>
            Public Overrides Function ExportParameters(ByVal includePrivateParams As Boolean) As RSAParameters
                Dim RSAp As New RSAParameters()
                RSAp.Modulus = CType(GetBytesOf(mod_n), Byte())
                RSAp.Exponent = CType(GetBytesOf(exp_e), Byte())

                If includePrivateParams Then
                    RSAp.P = CType(GetBytesOf(sig_p), Byte())
                    RSAp.Q = sig_q.bxn()
                    RSAp.DP = sig_dP.bxn()
                    RSAp.DQ = sig_dQ.bxn()
                    RSAp.InverseQ = sig_qInv.bxn()
                    RSAp.D = sig_d.bxn()
                End If

                Return RSAp
            End Function
            ''' <summary>
            ''' Textbook RSA on one block: the input must be exactly KeySizeValue bytes, the modulus
            ''' must be loaded, and the number must be below the modulus. The result is left-padded
            ''' with zeros to KeySizeValue so callers can index fixed positions; for example, a
            ''' 254-byte result with a 256-byte key gets two leading zeros.
            ''' </summary>
            Public Function RawEncrypt(ByVal rgb As Byte()) As Byte()
                If rgb.Length <> KeySizeValue Then Throw New ArgumentException(aXe.aVe.brq(19036))
                ' check that the key is set
                If IsSameObject(mod_n, Nothing) Then Throw New ArgumentException(aXe.aVe.brq(19040))
                ' The rgb value must be smaller than the modulus.
                Dim m As New age(rgb)
                If m >= mod_n Then Throw New ArgumentException(aXe.aVe.brq(19044))
                ' Computes m raised to exp_e modulo mod_n by handing the work to bxs through
                ' ModPowOf.
                Dim c As age = CType(ModPowOf(m, exp_e, mod_n), age)
                Dim res() As Byte = c.bxn()

                Return padArray(res, KeySizeValue)
            End Function
            ''' <summary>
            ''' Uses only sig_d and the modulus; the CRT parts are not involved here. It applies the
            ''' same length and range checks as RawEncrypt.
            ''' </summary>
            Public Function RawDecrypt(ByVal rgb As Byte()) As Byte()
                If rgb.Length <> KeySizeValue Then Throw New ArgumentException(aXe.aVe.brq(19048))
                ' check that the keys are available
                If Object.ReferenceEquals(sig_d, Nothing) Then Throw New ArgumentException(aXe.aVe.brq(19052))
                Dim c As New age(rgb)
                If IsGreaterOrEqual(c, mod_n) Then Throw New ArgumentException(aXe.aVe.brq(19056))
                Dim m As age = c.bxs(sig_d, mod_n)
                Dim res() As Byte = m.bxn()

                Return padArray(res, KeySizeValue)
            End Function
            ''' <summary>
            ''' Needs sig_p, sig_q, exp_e and mod_n loaded. The first test takes sig_p * sig_q with
            ''' mod_n, and the second takes exp_e with a value built from sig_p - 1 and sig_q;
            ''' either test returning True makes the result False.
            ''' </summary>
            Public Function IsKeyPair() As Boolean
                Dim Out_Value As age = sig_p * sig_q
                If Kg8e(Out_Value, mod_n) Then Return False
                Dim B As age = sig_p - CType(1, age)
                Dim Q As age = CType(KgLe(sig_q, Kg0e(1)), age)
                Dim R As age = CType(KgSe(B, Q), age)
                Dim x As age = CType(Kg6e(exp_e, R), age)

                If KgYe(x, 1UI) Then Return False
                Return True
            End Function
            ''' <summary>
            ''' Builds a type 2 block of exactly KeySizeValue bytes: 00 02, then padding, then 00,
            ''' then the data. With the 256-byte default and 100 data bytes, padLength is 153, so
            ''' the separator sits at index 155 and the data fills indices 156 to 255. At least 8
            ''' padding bytes are required, so the data may be at most KeySizeValue - 11 bytes, 245
            ''' here.
            ''' </summary>
            Public Function Encrypt(ByVal rgb As Byte(), ByVal fOAEP As Boolean) As Byte()
                If fOAEP Then Throw New ArgumentException(aXe.aVe.brq(19060))
                Dim dataLength As Integer = rgb.Length
                Dim padLength As Integer = KeySizeValue - 3 - dataLength
                If padLength < 8 Then Throw New ArgumentException(aXe.aVe.brq(19064))
                Dim block(KeySizeValue - 1) As Byte
                block(0) = 0
                block(1) = 2
                Dim padding(padLength - 1) As Byte
                Dim rng As New RNGCryptoServiceProvider()
                Kgme(rng, padding)
                ' Every padding byte ends nonzero: a zero at index i becomes i And &HFF, and
                ' indices whose low byte is 0 are forced to 1. This keeps the first zero after
                ' index 1 at the separator, which Decrypt relies on.
                For i As Integer = 0 To padLength - 1
                    If padding(i) = 0 Then
                        padding(i) = CByte(i And &HFF)
                    End If
                    If CByte(i And &HFF) = 0 Then
                        padding(i) = 1
                    End If
                Next
                Array.Copy(padding, 0, block, 2, padLength)
                block(padLength + 2) = 0
                KgZe(rgb, 0, block, padLength + 3, dataLength)
                Return RawEncrypt(block)
            End Function
            ''' <summary>
            ''' Reverses Encrypt. After the 00 02 header check, the first zero from index 2 onward
            ''' marks the separator, and everything after it is returned; a separator at 155 in a
            ''' 256-byte block yields 100 bytes. If no zero appears up to blockLength - 2, the
            ''' method throws.
            ''' </summary>
            Public Function Decrypt(ByVal rgb As Byte(), ByVal fOAEP As Boolean) As Byte()
                If fOAEP Then Throw New ArgumentException(aXe.aVe.brq(19068))
                Dim block() As Byte = RawDecrypt(rgb)
                If block(0) <> 0 OrElse block(1) <> 2 Then Throw New ArgumentException(aXe.aVe.brq(19072))
                Dim blockLength As Integer = block.Length
                For i As Integer = 2 To blockLength - 2
                    If block(i) = 0 Then
                        i += 1
                        Dim dataLength As Integer = blockLength - i
                        Dim data(dataLength - 1) As Byte
                        KgZe(block, i, data, 0, dataLength)
                        Return data
                    End If
                Next
                Throw New ArgumentException(aXe.aVe.brq(19076))
            End Function
            ''' <summary>
            ''' Matches case-insensitively, first against the OID that CryptoConfig maps for one
            ''' name, then against the result of Kgoe. Any other string throws.
            ''' </summary>
            Public Function GetAlgorithmId(ByVal str As String) As el0HACAw0TERCf30bC
                Dim algorithm As el0HACAw0TERCf30bC
                If String.Compare(str, CryptoConfig.MapNameToOID(aXe.aVe.brq(19080)), True) = 0 Then
                    algorithm = el0HACAw0TERCf30bC.MD5
                ElseIf String.Compare(str, CStr(Kgoe(aXe.aVe.brq(19084))), True) = 0 Then
                    algorithm = el0HACAw0TERCf30bC.SHA1
                Else
                    Throw New ArgumentException(aXe.aVe.brq(19088))
                End If
                Return algorithm
            End Function
            Public Function SignHash(ByVal rgbHash As Byte(), ByVal str As String) As Byte()
                Dim algorithm As el0HACAw0TERCf30bC = GetAlgorithmId(str)
                Return SignHash(rgbHash, algorithm)
            End Function
            ''' <summary>
            ''' Builds a type 1 block (00 01, FF bytes, 00, payload) and applies the private
            ''' exponent through RawDecrypt. The payload is the bare hash for None, 18 prefix bytes
            ''' plus 16 hash bytes for MD2, MD4 and MD5, or 15 plus 20 for SHA1. With 256 bytes and
            ''' SHA1, padLength is 218: FF fills 2 to 219, the zero sits at 220, the prefix at 221
            ''' to 235 and the hash at 236 to 255.
            ''' </summary>
            Public Function SignHash(ByVal rgbHash As Byte(), ByVal algorithm As el0HACAw0TERCf30bC) As Byte()
                Dim hashLength As Integer = rgbHash.Length
                Dim padLength As Integer = 0
                Dim block() As Byte
                Dim i As Integer
                ' An algorithm value outside these cases leaves padLength at 0, which the check
                ' below rejects.
                Select Case algorithm
                    Case el0HACAw0TERCf30bC.None
                        padLength = KeySizeValue - 3 - hashLength
                    Case el0HACAw0TERCf30bC.MD2, el0HACAw0TERCf30bC.MD4, el0HACAw0TERCf30bC.MD5
                        If hashLength <> 16 Then Throw New ArgumentException(aXe.aVe.brq(19092))
                        padLength = KeySizeValue - 3 - 34
                    Case el0HACAw0TERCf30bC.SHA1
                        If hashLength <> 20 Then Throw New ArgumentException(aXe.aVe.brq(19096))
                        padLength = KeySizeValue - 3 - 35
                End Select
                If padLength < 8 Then Throw New ArgumentException(aXe.aVe.brq(19100))
                block = New Byte(KeySizeValue - 1) {}
                block(0) = 0
                block(1) = 1
                For i = 0 To padLength - 1
                    block(i + 2) = 255
                Next
                block(padLength + 2) = 0
                Select Case algorithm
                    Case el0HACAw0TERCf30bC.None
                        KgZe(rgbHash, 0, block, padLength + 3, hashLength)
                    Case el0HACAw0TERCf30bC.MD2, el0HACAw0TERCf30bC.MD4, el0HACAw0TERCf30bC.MD5
                        KgZe(rgbPKCS1_MD_PADDING, 0, block, padLength + 3, 18)
                        ' Takes the numeric value of the enum member, so the three MD variants
                        ' share one prefix table.
                        block(padLength + 3 + 13) = CByte(algorithm)
                        Array.Copy(rgbHash, 0, block, padLength + 3 + 18, hashLength)
                    Case el0HACAw0TERCf30bC.SHA1
                        KgZe(rgbPKCS1_SHA1_PADDING, 0, block, padLength + 3, 15)
                        Array.Copy(rgbHash, 0, block, padLength + 3 + 15, hashLength)
                End Select
                Return RawDecrypt(block)
            End Function
            Public Function VerifyHash(ByVal rgbHash As Byte(), ByVal str As String, ByVal rgbSignature As Byte()) As Boolean
                Dim algorithm As el0HACAw0TERCf30bC = GetAlgorithmId(str)
                Return VerifyHash(rgbHash, rgbSignature, algorithm)
            End Function
            ''' <summary>
            ''' Applies the public exponent through RawEncrypt, then checks the 00 01 header, a run
            ''' of FF bytes and a zero. The length after the zero picks the format: 34 means an MD
            ''' prefix whose byte 13 must equal the algorithm, and 35 with SHA1 means the SHA-1
            ''' prefix. Otherwise, a bare hash of matching length is accepted only for None.
            ''' </summary>
            Public Function VerifyHash(ByVal rgbHash As Byte(), ByVal rgbSignature As Byte(), ByVal algorithm As el0HACAw0TERCf30bC) As Boolean
                Dim signatureLength As Integer = rgbSignature.Length
                ' A wrong-length signature returns False instead of letting RawEncrypt throw.
                If signatureLength <> KeySizeValue Then Return False
                Dim block() As Byte = RawEncrypt(rgbSignature)
                If block(0) <> 0 OrElse block(1) <> 1 Then Return False
                Dim blockLength As Integer = block.Length
                For i As Integer = 2 To blockLength - 2
                    Dim value As Byte = block(i)
                    If value = 0 Then
                        i += 1
                        Dim dataLength As Integer = blockLength - i
                        If dataLength = 34 Then
                            If block(i + 13) <> CByte(algorithm) Then Return False
                            ' Cleared after its check so the whole prefix compares equal to the
                            ' stored table.
                            block(i + 13) = 0
                            If Not readArray(block, i, rgbPKCS1_MD_PADDING, 0, 18) Then Return False
                            Return readArray(block, i + 18, rgbHash, 0, 16)
                        End If
                        If dataLength = 35 AndAlso algorithm = el0HACAw0TERCf30bC.SHA1 Then
                            If Not readArray(block, i, rgbPKCS1_SHA1_PADDING, 0, 15) Then Return False
                            Return readArray(block, i + 15, rgbHash, 0, 20)
                        End If
                        Return dataLength = rgbHash.Length AndAlso algorithm = el0HACAw0TERCf30bC.None AndAlso readArray(block, i, rgbHash, 0, dataLength)
                    End If
                    ' Any byte other than FF before the zero ends the scan and the signature
                    ' fails.
                    If value <> 255 Then Exit For
                Next
                Return False
            End Function
            ''' <summary>
            ''' Hashes buffer with halg through Kg5e and signs the hash. Only the two hash types
            ''' that GetHashAlgorithmId recognizes are accepted.
            ''' </summary>
            Public Function SignData(ByVal buffer As Byte(), ByVal halg As HashAlgorithm) As Byte()
                Dim algorithm As el0HACAw0TERCf30bC = GetHashAlgorithmId(halg)
                Dim hash() As Byte = CType(Kg5e(halg, buffer), Byte())
                Dim signature() As Byte = SignHash(hash, algorithm)
                Return signature
            End Function
            ''' <summary>
            ''' Hashes buffer the same way as SignData and checks the signature against that hash,
            ''' so both sides must use the same hash type.
            ''' </summary>
            Public Function VerifyData(ByVal buffer As Byte(), ByVal halg As HashAlgorithm, ByVal signature As Byte()) As Boolean
                Dim algorithm As el0HACAw0TERCf30bC = GetHashAlgorithmId(halg)
                Dim hash() As Byte = CType(Kg5e(halg, buffer), Byte())
                Return VerifyHash(hash, signature, algorithm)
            End Function
            ''' <summary>
            ''' The RSA base-class entry points map straight to the raw operations, with no padding
            ''' applied.
            ''' </summary>
            Public Overrides Function EncryptValue(ByVal rgb As Byte()) As Byte()
                Return RawEncrypt(rgb)
            End Function
            Public Overrides Function DecryptValue(ByVal rgb As Byte()) As Byte()
                Return RawDecrypt(rgb)
            End Function
            Public Overrides ReadOnly Property KeyExchangeAlgorithm() As String
                Get
                    Return aXe.aVe.brq(19104)
                End Get
            End Property
            Public Overrides ReadOnly Property SignatureAlgorithm() As String
                Get
                    Return aXe.aVe.brq(19108)
                End Get
            End Property
            ''' <summary>
            ''' The getter converts the stored byte count back to bits. Setting always throws, so
            ''' the size is fixed by the constructor.
            ''' </summary>
            Public Overrides Property KeySize() As Integer
                Get
                    Return KeySizeValue * 8 ' KeySizeValue is in bytes; key size in bits
                End Get
                Set(ByVal value As Integer)
                    Throw New ArgumentException()
                End Set
            End Property

            ''' <summary>
            ''' Drops every key part regardless of disposing. Later raw operations then fail their
            ''' Nothing checks and throw ArgumentException.
            ''' </summary>
            Protected Overrides Sub Dispose(ByVal disposing As Boolean)
                mod_n = Nothing
                exp_e = Nothing
                sig_d = Nothing
                sig_q = Nothing
                sig_dP = Nothing
                sig_dQ = Nothing
                sig_qInv = Nothing
                sig_p = Nothing
            End Sub

            ''' <summary>
            ''' Compares count bytes of b, starting at index, with data starting at offset, and
            ''' returns False at the first difference. It does no bounds checks of its own, so an
            ''' index past either array throws.
            ''' </summary>
            Private Function readArray(ByVal b() As Byte, ByVal index As Integer, ByVal data() As Byte, ByVal offset As Integer, ByVal count As Integer) As Boolean
                Dim i As Integer
                For i = 0 To count - 1
                    If b(i + index) <> data(i + offset) Then
                        Return False
                    End If
                Next
                Return True
            End Function
            ''' <summary>
            ''' Left-pads with zeros, moving the original bytes to the end: 3 bytes padded to 5
            ''' gives two zeros followed by the originals. Input that is already as long as len or
            ''' longer is returned as is, not truncated.
            ''' </summary>
            Private Function padArray(ByVal value() As Byte, ByVal len As Integer) As Byte()
                Dim newValue() As Byte

                Dim curLen As Integer = value.Length
                If curLen >= len Then
                    ' return the original array
                    Return value
                End If

                ReDim newValue(len - 1)

                Dim pads As Integer = len - curLen
                Dim i As Integer

                For i = 0 To pads - 1
                    newValue(i) = 0
                Next

                KgZe(value, 0, newValue, pads, curLen)

                Return newValue
            End Function
            ''' <summary>
            ''' Converts the byte form from bxn to Base64.
            ''' </summary>
            Private Function GetBase64String(ByVal value As age) As String
                Dim bytes() As Byte = value.bxn()
                Return Convert.ToBase64String(bytes)
            End Function
            ''' <summary>
            ''' Returns False without reading when KgOe reports a different name. Otherwise it reads
            ''' the element's text, converts it through KgCe and replaces bn, so a repeated element
            ''' keeps its last value.
            ''' </summary>
            Private Function ReadBigInteger(ByVal reader As XmlReader, ByVal strName As String, ByVal strFieldName As String, ByRef bn As age) As Boolean
                If KgOe(strName, strFieldName, True) <> 0 Then Return False
                Dim strBase64 As String = reader.ReadString()
                Dim B() As Byte = CType(KgCe(strBase64), Byte())
                Dim bnFret As New age(B)
                bn = bnFret
                Return True
            End Function
            ''' <summary>
            ''' Type identity is compared by reference, so only the exact types from the two handles
            ''' match; a derived class or any other hash class throws.
            ''' </summary>
            Private Function GetHashAlgorithmId(ByVal halg As HashAlgorithm) As el0HACAw0TERCf30bC
                Dim hashType As Type = halg.GetType()
                If IsSameObject(hashType, Kgfe(Kgbe(16777390))) Then
                    Return el0HACAw0TERCf30bC.MD5
                End If
                If IsSameObject(hashType, Type.GetTypeFromHandle(Kgbe(16777957))) Then
                    Return el0HACAw0TERCf30bC.SHA1
                End If
                Throw New ArgumentException(aXe.aVe.brq(19112))
            End Function

            Friend Shared Function ReadElementText(ByVal reader As Object) As Object
                Return CType(reader, XmlReader).ReadString()
            End Function

            Friend Shared Function IsSameObject(ByVal first As Object, ByVal second As Object) As Boolean
                Return Object.ReferenceEquals(first, second)
            End Function

            Friend Shared Function GetBytesOf(ByVal value As Object) As Object
                Return CType(value, age).bxn()
            End Function

            ''' <summary>
            ''' Hands the whole computation to bxs with the exponent and modulus after casting each
            ''' argument to age.
            ''' </summary>
            Friend Shared Function ModPowOf(ByVal value As Object, ByVal exponent As Object, ByVal modulus As Object) As Object
                Return CType(value, age).bxs(CType(exponent, age), CType(modulus, age))
            End Function

            ''' <summary>
            ''' Uses age's &gt;= operator, the same test RawEncrypt writes inline.
            ''' </summary>
            Friend Shared Function IsGreaterOrEqual(ByVal first As Object, ByVal second As Object) As Boolean
                Return CType(first, age) >= CType(second, age)
            End Function
        End Class

#End Region

#End Region

#Region "Properties"

#End Region

#Region "Methods"

#End Region

    End Class

#End Region

End Namespace
