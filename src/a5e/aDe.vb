' Holds one license's settings as plain properties and keeps its key in three stores: a registry
' key, a file beside the running assembly and a file under the common application data folder. The
' constructor seeds defaults and then passes the new instance to KHde. Reading LicenseKey parses
' each store that exists into an aye.aWe.ave and returns the Bhe of the record with the largest
' B6e. Writing repeats that choice, replaces Bhe on the chosen record and writes its serialized
' form back to the registry and both files. Both accessors call aye.aWe.OFe() first and run under
' a lock on aye.aWe.Hie.
Imports System.IO
Imports System.Text
Imports Microsoft.Win32

Namespace a5e
    Partial Friend Class aDe

        Friend Sub New()
            aTe.axe.SLV0fFIsptsZtjvFft17()
            ' Expiration starts at the current moment, so a new instance carries a date even
            ' before any license data is applied.
            ExpirationDate = Date.Now
            ' The hardware ID is captured once, here; later changes to aye.aWe.aUe.Hde do not
            ' reach this property.
            HardwareID = aye.aWe.aUe.Hde
            AdditionalInformation = New SortedList()
            LicenseServer = aXe.aVe.brq(19140)
            LicenseServerUrl = aXe.aVe.brq(19144)
            ' KHde gets the instance only after every default above is set, so it sees these
            ' seeded values rather than empty ones.
            KHde(Me)
        End Sub

#Region "Properties"

        ''' <summary>
        ''' Reads and writes the FloatingLicense property, so setting either name changes both.
        ''' </summary>
        Public Property IsFloatingLicense As Boolean
            Get
                Return FloatingLicense
            End Get
            Set(ByVal value As Boolean)
                FloatingLicense = value
            End Set
        End Property

        Public Property LicenseServerUrl As String

        Public Property LicenseStatus As IntelliLock.Licensing.LicenseStatus
        Public Property LicenseStatus2 As IntelliLock.Licensing.LicenseStatus
        Public Property LicenseStatus3 As IntelliLock.Licensing.LicenseStatus
        Public Property LicenseLocation As IntelliLock.Licensing.LicenseLocation
        Public Property IsFirstProtectedUsageException As Boolean

        Public Property FloatingLicense As Boolean

        Public Property LicenseServer As String

        Public Property ExpirationDate As DateTime

        ''' <summary>
        ''' These flags are stored apart from the values they qualify; nothing in this class ties
        ''' them, so ExpirationDays keeps its number when ExpirationDaysEnabled is False.
        ''' </summary>
        Public Property ExpirationDateEnabled As Boolean
        Public Property ExpirationDaysEnabled As Boolean

        Public Property ExpirationDays As Integer

        ''' <summary>
        ''' DaysLeft, ExecutionsLeft and GlobalTimeLeft are plain stored values, not worked out from
        ''' ExpirationDate or the counters here; whoever fills this object must set them.
        ''' </summary>
        Public Property DaysLeft As Integer

        Public Property Executions As Integer

        Public Property ExecutionsLeft As Integer
        Public Property ExecutionsEnabled As Boolean
        Public Property RuntimeEnabled As Boolean

        Public Property Runtime As Integer

        Public Property GlobalTimeEnabled As Boolean

        Public Property GlobalTime As Integer

        Public Property GlobalTimeLeft As Integer

        Public Property Instances As Integer

        Public Property InstancesEnabled As Boolean
        Public Property HardwareLock As Boolean

        Public Property LicenseKey As String
            Get
                Dim keyName As String = Nothing
                Dim root As RegistryKey = Nothing, subKey As RegistryKey = Nothing
                Dim registryInfo As aye.aWe.ave = Nothing, assemblyInfo As aye.aWe.ave = Nothing, sharedInfo As aye.aWe.ave = Nothing
                Dim result As aye.aWe.ave
                Dim primaryPath, secondaryPath As String
                ' Each store is read inside its own Try, so this outer Try only catches failures
                ' from OFe or from reading Bhe, and then the getter returns an empty string.
                Try
                    ' Locking on the shared object serializes this getter with the setter, so a
                    ' read never sees the stores while a write is halfway done.
                    SyncLock aye.aWe.Hie
                        aye.aWe.OFe()
                        result = Nothing
                        Try
                            primaryPath = aye.aWe.aUe.HZe
                            secondaryPath = aye.aWe.aUe.HOe
                            keyName = aye.aWe.HYe & aXe.aVe.brq(19148)
                            root = Nothing
                            root = Registry.CurrentUser
                            ' When aye.aWe.OPe() is True the key is looked up under LocalMachine
                            ' instead of CurrentUser.
                            If aye.aWe.OPe() Then
                                root = Registry.LocalMachine
                            End If
                            ' The primary path is tried first and the secondary one only when no
                            ' key exists there; both are opened read-only.
                            subKey = root.OpenSubKey(primaryPath & keyName, False)
                            If subKey Is Nothing Then
                                subKey = root.OpenSubKey(secondaryPath & keyName, False)
                            End If
                            If subKey IsNot Nothing Then
                                registryInfo = New aye.aWe.ave()
                                ' A missing value reaches BLe as Nothing; any exception here just
                                ' leaves this store out of the choice.
                                registryInfo.BLe(CStr(subKey.GetValue(aXe.aVe.brq(19152))), aye.aWe.Hue, aye.aWe.Hee)
                                ' The first store found becomes the result, and a later one
                                ' replaces it only on a strictly larger B6e; with registry 3,
                                ' assembly file 5 and shared file 5, the assembly file wins
                                ' because ties keep the earlier store.
                                If result Is Nothing Then
                                    result = registryInfo
                                End If
                                If registryInfo.B6e > result.B6e Then
                                    result = registryInfo
                                End If
                            End If
                        Catch
                        End Try

                        Try
                            ' An empty string from aXe.aVe.brt skips this store; otherwise it must
                            ' name an existing file, whose folder holds the file named
                            ' aye.aWe.Hwe.
                            If aXe.aVe.brt(Me.GetType().Assembly).ToString().Length > 0 Then
                                If File.Exists(aXe.aVe.brt(Me.GetType().Assembly).ToString()) Then
                                    assemblyInfo = New aye.aWe.ave()
                                    assemblyInfo.BLe(aye.aWe.OOe(Path.GetDirectoryName(aXe.aVe.brt(Me.GetType().Assembly).ToString()), aye.aWe.Hwe), aye.aWe.Hue, aye.aWe.Hee)
                                    If result Is Nothing Then
                                        result = assemblyInfo
                                    End If
                                    If assemblyInfo.B6e > result.B6e Then
                                        result = assemblyInfo
                                    End If
                                End If
                            End If
                        Catch
                        End Try

                        Try
                            ' The path is built by plain concatenation, so any separators must
                            ' come from aye.aWe.aUe.H8e.
                            If File.Exists(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & aye.aWe.aUe.H8e & aye.aWe.Hwe) Then
                                sharedInfo = New aye.aWe.ave()
                                ' The bytes are decoded as UTF-16, which matches the setter's
                                ' Encoding.Unicode.GetBytes.
                                sharedInfo.BLe(Encoding.Unicode.GetString(aye.aWe.OXe(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & aye.aWe.aUe.H8e & aye.aWe.Hwe)), aye.aWe.Hue, aye.aWe.Hee)
                                If result Is Nothing Then
                                    result = sharedInfo
                                End If
                                If sharedInfo.B6e > result.B6e Then
                                    result = sharedInfo
                                End If
                            End If
                        Catch
                        End Try

                        ' With no store found, a fresh record is used so the getter returns its
                        ' default Bhe instead of failing on Nothing.
                        If result Is Nothing Then
                            result = New aye.aWe.ave()
                        End If
                        Return result.Bhe
                    End SyncLock
                Catch
                End Try
                Return ""
            End Get
            Set(ByVal value As String)
                Dim keyName As String = Nothing
                Dim root As RegistryKey = Nothing, subKey As RegistryKey = Nothing
                Dim registryInfo As aye.aWe.ave = Nothing, assemblyInfo As aye.aWe.ave = Nothing, sharedInfo As aye.aWe.ave = Nothing
                Dim writeRoot As RegistryKey = Nothing, writeKey As RegistryKey = Nothing
                Dim data As Byte() = Nothing
                ' When aXe.aVe.bro(1352) is True, the whole write is skipped and the value is
                ' dropped without error.
                If Not aXe.aVe.bro(1352) Then
                    Try
                        Dim result As aye.aWe.ave
                        Dim primaryPath, secondaryPath, writePath, writeKeyName As String
                        Dim stream As FileStream
                        SyncLock aye.aWe.Hie
                            aye.aWe.OFe()
                            result = Nothing
                            ' This repeats the getter's selection, so the new key is written onto
                            ' the record with the largest B6e and that record's other contents are
                            ' kept.
                            Try
                                primaryPath = aye.aWe.aUe.HZe
                                secondaryPath = aye.aWe.aUe.HOe
                                keyName = aye.aWe.HYe & aXe.aVe.brq(19156)
                                root = Nothing
                                root = Registry.CurrentUser
                                If aye.aWe.OPe() Then
                                    root = Registry.LocalMachine
                                End If
                                subKey = root.OpenSubKey(primaryPath & keyName, False)
                                If subKey Is Nothing Then
                                    subKey = root.OpenSubKey(secondaryPath & keyName, False)
                                End If
                                If subKey IsNot Nothing Then
                                    registryInfo = New aye.aWe.ave()
                                    registryInfo.BLe(CStr(subKey.GetValue(aXe.aVe.brq(19160))), aye.aWe.Hue, aye.aWe.Hee)
                                    If result Is Nothing Then
                                        result = registryInfo
                                    End If
                                    If registryInfo.B6e > result.B6e Then
                                        result = registryInfo
                                    End If
                                End If
                            Catch
                            End Try

                            Try
                                If aXe.aVe.brt(Me.GetType().Assembly).ToString().Length > 0 Then
                                    If File.Exists(aXe.aVe.brt(Me.GetType().Assembly).ToString()) Then
                                        assemblyInfo = New aye.aWe.ave()
                                        assemblyInfo.BLe(aye.aWe.OOe(Path.GetDirectoryName(aXe.aVe.brt(Me.GetType().Assembly).ToString()), aye.aWe.Hwe), aye.aWe.Hue, aye.aWe.Hee)
                                        If result Is Nothing Then
                                            result = assemblyInfo
                                        End If
                                        If assemblyInfo.B6e > result.B6e Then
                                            result = assemblyInfo
                                        End If
                                    End If
                                End If
                            Catch
                            End Try

                            Try
                                If File.Exists(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & aye.aWe.aUe.H8e & aye.aWe.Hwe) Then
                                    sharedInfo = New aye.aWe.ave()
                                    sharedInfo.BLe(Encoding.Unicode.GetString(aye.aWe.OXe(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & aye.aWe.aUe.H8e & aye.aWe.Hwe)), aye.aWe.Hue, aye.aWe.Hee)
                                    If result Is Nothing Then
                                        result = sharedInfo
                                    End If
                                    If sharedInfo.B6e > result.B6e Then
                                        result = sharedInfo
                                    End If
                                End If
                            Catch
                            End Try

                            If result Is Nothing Then
                                result = New aye.aWe.ave()
                            End If
                            ' Only Bhe is replaced; everything else in the chosen record is
                            ' written back unchanged.
                            result.Bhe = value

                            Try
                                ' Writes go only to the primary path, never the secondary one the
                                ' reads fall back to.
                                writePath = aye.aWe.aUe.HZe
                                writeKeyName = aye.aWe.HYe & aXe.aVe.brq(19164)
                                writeRoot = Registry.CurrentUser
                                If aye.aWe.OPe() Then
                                    writeRoot = Registry.LocalMachine
                                End If
                                ' The key is opened read-only just to test that it exists and is
                                ' created when missing; it is then opened again with write access
                                ' below.
                                writeKey = writeRoot.OpenSubKey(writePath & writeKeyName, False)
                                If writeKey Is Nothing Then
                                    writeRoot = Registry.CurrentUser
                                    If aye.aWe.OPe() Then
                                        writeRoot = Registry.LocalMachine
                                    End If
                                    writeKey = writeRoot.CreateSubKey(writePath & writeKeyName)
                                End If
                                writeRoot = Registry.CurrentUser
                                If aye.aWe.OPe() Then
                                    writeRoot = Registry.LocalMachine
                                End If
                                writeKey = writeRoot.OpenSubKey(writePath & writeKeyName, True)
                                If writeKey IsNot Nothing Then
                                    ' The record is serialized with the same two arguments the
                                    ' getter passes to BLe, so the stored text can be parsed back.
                                    writeKey.SetValue(aXe.aVe.brq(19168), result.Bwe(aye.aWe.Hue, aye.aWe.Hee))
                                    writeKey.Close()
                                End If
                            Catch
                            End Try

                            ' Each of the three writes has its own Try, so a failure in one store
                            ' does not stop the others.
                            Try
                                If aXe.aVe.brt(Me.GetType().Assembly).ToString().Length > 0 Then
                                    If File.Exists(aXe.aVe.brt(Me.GetType().Assembly).ToString()) Then
                                        ' O7e gets the assembly's folder and file name
                                        ' aye.aWe.Hwe, the same location the getter reads through
                                        ' OOe, and writes there only if the assembly file exists.
                                        aye.aWe.O7e(Path.GetDirectoryName(aXe.aVe.brt(Me.GetType().Assembly).ToString()), aye.aWe.Hwe, CStr(result.Bwe(aye.aWe.Hue, aye.aWe.Hee)))
                                    End If
                                End If
                            Catch
                            End Try

                            Try
                                ' FileMode.Create truncates an existing file, so no bytes from a
                                ' longer earlier key stay behind the new data.
                                stream = New FileStream(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & aye.aWe.aUe.H8e & aye.aWe.Hwe, FileMode.Create, FileAccess.ReadWrite)
                                data = Encoding.Unicode.GetBytes(CStr(result.Bwe(aye.aWe.Hue, aye.aWe.Hee)))
                                stream.Write(data, 0, data.Length)
                                stream.Close()
                            Catch
                            End Try
                        End SyncLock
                    Catch
                    End Try
                End If
            End Set
        End Property

        Public Property IsTrial As Boolean

        Public Property HardwareID As String

        ''' <summary>
        ''' The constructor sets an empty SortedList, so this is not Nothing unless a caller
        ''' replaces it.
        ''' </summary>
        Public Property AdditionalInformation As SortedList

        Public Property EnterpriseLicense As Boolean
        Public Property LicenseClient As Boolean
        Public Property UsesService As Boolean
        Public Property UppercaseAdobe As Boolean
        Public Property SubscribeNotify As Boolean
        Public Property Substitude As Boolean
        Public Property IsDotNetLicense As Boolean

        ''' <summary>
        ''' A plain stored count; nothing here links it to Executions or ExecutionsLeft.
        ''' </summary>
        Public Property ExecutionsUsed As Integer

#End Region
    End Class

End Namespace
