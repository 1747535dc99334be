' Computes machine identifiers for a LicenseProvider from hardware and network values read through
' WMI and NetworkInterface, and adds small file and signature helpers. Each caching reader keeps
' its string in a shared field behind a Boolean flag, so only its first call queries the system
' and later calls return the stored value, even an empty one. Oqe, O2e and Oye hold HWeLock while
' they MD5-hash up to six sources and join selected hash bytes as decimal text. OFe and OZe
' instead pass a marker string through ODe and turn the first 16 encoded bytes into a dashed
' decimal string. O4e chooses between O2e and Oye by the constant that Obe returns.
Imports System.IO
Imports System.Reflection
Imports System.Text
Imports System.Management
Imports System.Security.Cryptography
Imports System.Net.NetworkInformation
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports System.Threading

Namespace aye
Partial Friend Class aWe
    Inherits LicenseProvider

#Region "Private Member Variables"
    ''' <summary>
    ''' OEe passes this to Oke as the second argument when it opens a file for writing; XQe plays
    ''' the same part for reading in O1e.
    ''' </summary>
    Private Const XEe As UInteger = 1073741824UI
    Private Const XQe As UInteger = 2147483648UI
    Friend Shared ReadOnly HWeLock As New Object() ' lock object (was HWe, one name in VB with the file name Hwe)
    ''' <summary>
    ''' OFe and OZe put this before their marker text when it is non-empty, so changing it changes
    ''' every DSZ and Dsz identifier.
    ''' </summary>
    Friend Shared HLe As String = String.Empty
    Private Shared HCe As String        ' Holds cached path
    ''' <summary>
    ''' Holds the last identifier built by OFe; each call clears it and rebuilds it from scratch.
    ''' </summary>
    Friend Shared machineId As String
    ''' <summary>
    ''' Holds the last identifier built by OZe, rebuilt on every call in the same way.
    ''' </summary>
    Friend Shared HYe As String
    ''' <summary>
    ''' The string fields come in cache/flag pairs: firstMacAddress with Hve, Hxe with HPe, HGe with
    ''' Hae, HKe with H6e, Hre with Hhe and Hfe with Hqe.
    ''' </summary>
    Private Shared firstMacAddress As String
    Private Shared Hve As Boolean
    Private Shared Hxe As String
    Private Shared HPe As Boolean
    Private Shared HGe As String
    Private Shared Hae As Boolean
    Private Shared HKe As String
    Private Shared H6e As Boolean
    Private Shared Hre As String
    Private Shared Hhe As Boolean
    Private Shared Hfe As String
    Private Shared Hqe As Boolean
#End Region

#Region "Public Mac Address functions"
    ' Return the path of where this application is installed.
    ' Returns the cached value, if any.
    Private Shared Function GetApplicationPath() As String
        ' Any failure returns "" without setting HCe, so the next call tries again.
        Try
            ' Resolve the base path and cache it.
            If HCe Is Nothing Then ' have we cached the application path?
                ' Get the current assembly.
                Dim webApplication As Assembly = Assembly.GetEntryAssembly()

                ' Get the current path.
                If webApplication Is Nothing Then
                    ' Reached when GetEntryAssembly returns Nothing, as it does when the process
                    ' entry point is not a managed assembly. O6e then fills a 260-character buffer
                    ' given a zero module address, and the text is passed to KF3e.
                    Try
                        Dim dllFilePath As New System.Text.StringBuilder(260)
                        Dim noneModuleAddress As System.IntPtr = System.IntPtr.Zero 'this loads file name for calling Module
                        O6e(noneModuleAddress, dllFilePath, dllFilePath.Capacity) 'file name
                        HCe = KF3e(dllFilePath.ToString())
                    Catch
                        Dim webCodeBase As String = webApplication.CodeBase
                        Dim appPath As Uri = New Uri(webCodeBase)
                        If appPath.Scheme = "file" Then
                            HCe = Ofe(webCodeBase)
                        Else
                            HCe = appPath.ToString()
                        End If
                    End Try
                    ' Returns here so the EscapedCodeBase branch below runs only when an entry
                    ' assembly exists.
                    Return HCe
                End If
                ' EscapedCodeBase keeps characters such as spaces escaped so the Uri constructor
                ' accepts the text; Ofe unescapes them again for file paths.
                Dim codeBase As String = webApplication.EscapedCodeBase
                Dim appPath1 As New Uri(codeBase)
                ' A non-file scheme keeps the whole URI text as the application path.
                If appPath1.Scheme = "file" Then
                    HCe = Ofe(codeBase)
                Else
                    HCe = appPath1.ToString()
                End If
            End If

            Return HCe
        Catch
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Unescapes the URI path, so "%20" becomes a space. A '#' in a file name, which Uri splits off
    ''' as the fragment, is restored by appending the unescaped Fragment.
    ''' </summary>
    Friend Shared Function Ofe(ByVal codeBase As String) As String
        ' Return the absolute path.
        Dim info As New Uri(codeBase)
        Return Uri.UnescapeDataString(info.AbsolutePath) & Uri.UnescapeDataString(info.Fragment)
    End Function


    ' Build an identifier from hashes of several machine-specific values.
    Friend Shared Function Oqe( _
                                ByVal usePart2 As Boolean, _
                                ByVal usePart3 As Boolean, _
                                ByVal usePart4 As Boolean, _
                                ByVal usePart5 As Boolean, _
                                ByVal usePart1 As Boolean, _
                                ByVal usePart6 As Boolean _
                                ) As String
        ' Callers should note that usePart1 is the fifth parameter, not the first. The lock is
        ' released when Return leaves the SyncLock block.
        SyncLock HWeLock
            Dim result As String = ""
            ' One MD5 instance serves all six parts.
            Dim hasher As MD5 = New MD5CryptoServiceProvider()
            ' An enabled part appends bytes 3 and 11 of its source's hash as decimal text, then a
            ' dash: bytes 42 and 7 give "427-". A byte prints as one to three digits, so segment
            ' lengths vary and only the dashes mark the boundaries.
            If usePart1 Then
                Dim hash As Byte() = hasher.ComputeHash(KF8e().GetBytes(KFMe()))
                result = hash(3).ToString()
                result = result & hash(11).ToString() & "-"
            Else
                ' With part 1 off, the text starts as "ren" with no dash, so the next segment runs
                ' straight on: bytes 12 and 200 give "ren12200-".
                result = "ren"
            End If
            If usePart2 Then
                Dim hash As Byte() = hasher.ComputeHash(KF8e().GetBytes(KFEe()))
                result = result & hash(3).ToString()
                result = result & hash(11).ToString() & "-"
            Else
                ' A disabled part hashes the text built so far, so its digits still depend on the
                ' earlier parts. Each position reads its own byte pair: 6 and 7 here, then 15 and
                ' 7, 2 and 14, 1 and 9, and 6 and 8.
                Dim hash As Byte() = hasher.ComputeHash(Encoding.Unicode.GetBytes(result))
                result = result & hash(6).ToString()
                result = result & hash(7).ToString() & "-"
            End If
            If usePart3 Then
                Dim hash As Byte() = hasher.ComputeHash(Encoding.Unicode.GetBytes(KFBe()))
                result = result & hash(3).ToString()
                result = result & hash(11).ToString() & "-"
            Else
                Dim hash As Byte() = hasher.ComputeHash(Encoding.Unicode.GetBytes(result))
                result = result & hash(15).ToString()
                result = result & hash(7).ToString() & "-"
            End If
            If usePart4 Then
                Dim hash As Byte() = hasher.ComputeHash(KF8e().GetBytes(Ote()))
                result = result & hash(3).ToString()
                result = result & hash(11).ToString() & "-"
            Else
                Dim hash As Byte() = hasher.ComputeHash(Encoding.Unicode.GetBytes(result))
                result = result & hash(2).ToString()
                result = result & hash(14).ToString() & "-"
            End If
            If usePart5 Then
                Dim hash As Byte() = hasher.ComputeHash(KF8e().GetBytes(KFJe()))
                result = result & hash(3).ToString()
                result = result & hash(11).ToString() & "-"
            Else
                Dim hash As Byte() = hasher.ComputeHash(Encoding.Unicode.GetBytes(result))
                result = result & hash(1).ToString()
                result = result & hash(9).ToString() & "-"
            End If
            ' The last part adds no dash, so the result has five dashes when part 1 is on and four
            ' when it is off.
            If usePart6 Then
                Dim hash As Byte() = hasher.ComputeHash(Encoding.Unicode.GetBytes(bta()))
                result = result & hash(3).ToString()
                result = result & hash(11).ToString()
            Else
                Dim hash As Byte() = hasher.ComputeHash(KF8e().GetBytes(result))
                result = result & hash(6).ToString()
                result = result & hash(8).ToString()
            End If
            Return result
        End SyncLock
    End Function

    ' Selects which variant builds the identifier.
    Friend Shared Function Obe() As String
        ' The value is fixed, so O4e always calls O2e, and Oye is reached only if this changes.
        Return "vb"
    End Function


    ''' <summary>
    ''' Passes the six flags through unchanged and in the same order.
    ''' </summary>
    Friend Shared Function O4e(ByVal usePart2 As Boolean, ByVal usePart3 As Boolean, ByVal usePart4 As Boolean, ByVal usePart5 As Boolean, ByVal usePart1 As Boolean, ByVal usePart6 As Boolean) As String
        If (Obe() = "vb") Then
            Return (O2e(usePart2, usePart3, usePart4, usePart5, usePart1, usePart6))
        End If
        Return (Oye(usePart2, usePart3, usePart4, usePart5, usePart1, usePart6))
    End Function

    ' Identifier variant used when Obe returns "vb".
    Friend Shared Function O2e(ByVal usePart2 As Boolean, ByVal usePart3 As Boolean, ByVal usePart4 As Boolean, ByVal usePart5 As Boolean, ByVal usePart1 As Boolean, ByVal usePart6 As Boolean) As String
        ' Monitor.Enter paired with Monitor.Exit in Finally holds HWeLock exactly as Oqe's
        ' SyncLock does.
        Monitor.Enter(HWeLock)
        Try
            Dim result As String = ""
            Dim hasher As MD5 = New MD5CryptoServiceProvider()
            ' Follows Oqe's layout, but part 1 reads bsz, part 5 reads btb and part 6 reads KFge.
            ' Part 3 and the part 5 fallback encode with KF8e, and the part 6 fallback uses
            ' Encoding.Unicode, so O2e and Oqe give different results for the same flags.
            If usePart1 Then
                Dim hash As Byte() = hasher.ComputeHash(KF8e().GetBytes(bsz()))
                result = hash(3).ToString()
                result = result + hash(11).ToString() + "-"
            Else
                result = "ren"
            End If
            If usePart2 Then
                Dim hash As Byte() = hasher.ComputeHash(KF8e().GetBytes(KFEe()))
                result = result & hash(3).ToString()
                result = result & hash(11).ToString() + "-"
            Else
                Dim hash As Byte() = hasher.ComputeHash(Encoding.Unicode.GetBytes(result))
                result = result & hash(6).ToString()
                result = result & hash(7).ToString() + "-"
            End If
            If usePart3 Then
                Dim hash As Byte() = hasher.ComputeHash(KF8e().GetBytes(KFBe()))
                result = result + hash(3).ToString()
                result = result + hash(11).ToString() + "-"
            Else
                Dim hash As Byte() = hasher.ComputeHash(Encoding.Unicode.GetBytes(result))
                result = result + hash(15).ToString()
                result = result + hash(7).ToString() + "-"
            End If
            If usePart4 Then
                Dim hash As Byte() = hasher.ComputeHash(KF8e().GetBytes(Ote()))
                result = result & hash(3).ToString()
                result = result & hash(11).ToString() + "-"
            Else
                Dim hash As Byte() = hasher.ComputeHash(Encoding.Unicode.GetBytes(result))
                result = result + hash(2).ToString()
                result = result + hash(14).ToString() + "-"
            End If
            If usePart5 Then
                Dim hash As Byte() = hasher.ComputeHash(KF8e().GetBytes(btb()))
                result = result + hash(3).ToString()
                result = result + hash(11).ToString() + "-"
            Else
                Dim hash As Byte() = hasher.ComputeHash(KF8e().GetBytes(result))
                result = result + hash(1).ToString()
                result = result + hash(9).ToString() + "-"
            End If
            If usePart6 Then
                Dim hash As Byte() = hasher.ComputeHash(Encoding.Unicode.GetBytes(KFge()))
                result = result & hash(3).ToString()
                result = result & hash(11).ToString()
            Else
                Dim hash As Byte() = hasher.ComputeHash(Encoding.Unicode.GetBytes(result))
                result = result & hash(6).ToString()
                result = result + hash(8).ToString()
            End If
            Return result
        Finally
            Monitor.[Exit](HWeLock)
        End Try
    End Function

    ' Identifier variant used otherwise.
    Friend Shared Function Oye(ByVal usePart2 As Boolean, ByVal usePart3 As Boolean, ByVal usePart4 As Boolean, ByVal usePart5 As Boolean, ByVal usePart1 As Boolean, ByVal usePart6 As Boolean) As String
        Monitor.Enter(HWeLock)
        Try
            Dim result As String = ""
            Dim hasher As MD5 = New MD5CryptoServiceProvider()
            ' Here every source is encoded with Encoding.Unicode and every fallback uses KF8e's
            ' GetBytes. Parts 3 to 5 read KFHe, KF1e and KFUe, so Oye's output differs from both
            ' O2e and Oqe.
            If usePart1 Then
                Dim hash As Byte() = hasher.ComputeHash(Encoding.Unicode.GetBytes(bsz()))
                result = hash(3).ToString()
                result = result & hash(11).ToString() + "-"
            Else
                result = "ren"
            End If
            If usePart2 Then
                Dim hash As Byte() = hasher.ComputeHash(Encoding.Unicode.GetBytes(KFEe()))
                result = result & hash(3).ToString()
                result = result & hash(11).ToString() + "-"
            Else
                Dim hash As Byte() = hasher.ComputeHash(KF8e().GetBytes(result))
                result = result & hash(6).ToString()
                result = result & hash(7).ToString() + "-"
            End If
            If usePart3 Then
                Dim hash As Byte() = hasher.ComputeHash(KF8e().GetBytes(KFHe()))
                result = result + hash(3).ToString()
                result = result & hash(11).ToString() + "-"
            Else
                Dim hash As Byte() = hasher.ComputeHash(KF8e().GetBytes(result))
                result = result & hash(15).ToString()
                result = result & hash(7).ToString() + "-"
            End If
            If usePart4 Then
                Dim hash As Byte() = hasher.ComputeHash(Encoding.Unicode.GetBytes(KF1e()))
                result = result & hash(3).ToString()
                result = result & hash(11).ToString() + "-"
            Else
                Dim hash As Byte() = hasher.ComputeHash(KF8e().GetBytes(result))
                result = result + hash(2).ToString()
                result = result + hash(14).ToString() + "-"
            End If
            If usePart5 Then
                Dim hash As Byte() = hasher.ComputeHash(Encoding.Unicode.GetBytes(KFUe()))
                result = result + hash(3).ToString()
                result = result + hash(11).ToString() + "-"
            Else
                Dim hash As Byte() = hasher.ComputeHash(KF8e().GetBytes(result))
                result = result + hash(1).ToString()
                result = result + hash(9).ToString() + "-"
            End If
            If usePart6 Then
                Dim hash As Byte() = hasher.ComputeHash(Encoding.Unicode.GetBytes(bta()))
                result = result & hash(3).ToString()
                result = result & hash(11).ToString()
            Else
                Dim hash As Byte() = hasher.ComputeHash(KF8e().GetBytes(result))
                result = result & hash(6).ToString()
                result = result & hash(8).ToString()
            End If
            Return result
        Finally
            Monitor.[Exit](HWeLock)
        End Try
    End Function

    ' Builds the formatted machine identifier.
    Friend Shared Function OFe() As String
        KFae()
        machineId = "DSK:"
        If HLe.Length > 0 Then
            machineId = HLe + machineId
        End If
        ' Only the first 16 bytes of ODe's result are read. If it encodes to fewer bytes,
        ' data(Index) throws IndexOutOfRangeException.
        machineId = ODe(machineId)
        Dim data As Byte() = KF8e().GetBytes(machineId)
        machineId = ""
        ' Each byte prints as one to three digits, so the 16 bytes give 16 to 48 digits.
        For Index As Integer = 0 To 15
            machineId = machineId & data(Index).ToString()
        Next Index
        machineId = "DSZ" & machineId
        ' The insert offsets count the dashes already added, leaving six digits after "DSZ" and
        ' four between dashes. The digits "1234567890123456789012" give
        ' "DSZ123456-7890-1234-5678-9012". The last Insert needs "DSZ" plus at least 18 digits.
        machineId = machineId.Insert(9, "-")
        machineId = machineId.Insert(14, "-")
        machineId = machineId.Insert(19, "-")
        machineId = machineId.Insert(24, "-")
        Return machineId
    End Function

    ' Builds an alternative machine identifier from the first hardware value that can be read.
    Friend Shared Function OZe() As String
        ' The next source is tried only when the previous one throws. An empty but successful read
        ' is used as it is.
        HYe = ""
        Try
            HYe = KF1e()
        Catch
            Try
                HYe = KFue()
            Catch
                Try
                    HYe = GetFirstMacAddress()
                Catch
                    HYe = ""
                End Try
            End Try
        End Try

        ' The marker goes after the hardware value, and HLe, when set, goes before both.
        HYe = HYe & "DSK:"
        If HLe.Length > 0 Then
            HYe = HLe & HYe
        End If
        HYe = ODe(HYe)
        ' Encoding.Unicode uses two bytes per character, so the 16 bytes cover the first eight
        ' characters. For a character below 256 the second byte is 0, so 'A' adds "650".
        Dim data As Byte() = Encoding.Unicode.GetBytes(HYe)
        HYe = ""
        For Index As Integer = 0 To 15
            HYe = HYe & data(Index).ToString()
        Next Index
        ' The "Dsz" prefix keeps this format distinct from OFe's "DSZ"; the dashes go at the same
        ' positions.
        HYe = "Dsz" & HYe
        HYe = HYe.Insert(9, "-")
        HYe = HYe.Insert(14, "-")
        HYe = HYe.Insert(19, "-")
        HYe = HYe.Insert(24, "-")
        Return HYe
    End Function

    ' Writes text to a file; returns 0 on failure.
    Friend Shared Function O7e(ByVal folderPath As String, ByVal fileName As String, ByVal content As String) As UInteger
        ' Any exception, including OEe's Win32Exception, becomes 0, which is also the byte count
        ' for empty content.
        Try
            Return OEe(content, folderPath, fileName)
        Catch
            Return 0UI
        End Try
    End Function

    ' Reads a file as ASCII text; returns an empty string on failure.
    Friend Shared Function OOe(ByVal folderPath As String, ByVal fileName As String) As String
        ' "" here stands for both a failed read and an empty file.
        Try
            Return O1e(folderPath, fileName)
        Catch
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Creates a new wizRSA and has KFQe load keyText into it.
    ''' </summary>
    Friend Shared Function O8e(ByVal keyText As String) As wizRSA
        Dim result As New wizRSA()
        KFQe(result, keyText)
        Return result
    End Function

    ''' <summary>
    ''' Creates SHA1 by name and returns KFve's verdict for the data and signature.
    ''' </summary>
    Friend Shared Function OJe(ByVal provider As wizRSA, ByVal data As Byte(), ByVal signature As Byte()) As Boolean
        Return KFve(provider, data, HashAlgorithm.Create("SHA1"), signature)
    End Function

    Friend Shared Function OXe(ByVal path As String) As Byte()
        Dim ret As Byte()
        ' FileShare.Read lets other readers open the file while it is being read.
        Using streams As FileStream = New FileStream(path, FileMode.Open, FileAccess.Read, FileShare.Read)
            Dim streamPosition As Integer = 0
            Dim streamLength As Long = streams.Length
            ' CInt throws OverflowException for files larger than Integer.MaxValue bytes. The loop
            ' below is needed because Read may return fewer bytes than requested.
            Dim lenToRead As Integer = CInt(streamLength)
            ret = New Byte(lenToRead - 1) {}
            While lenToRead > 0
                Dim n As Integer = streams.Read(ret, streamPosition, lenToRead)
                streamPosition += n
                lenToRead -= n
            End While
        End Using
        Return ret
    End Function

    Public Shared Sub OHe(ByVal path As String, ByVal data As Byte())
        ' FileMode.Create overwrites an existing file or creates a new one.
        Using fs As FileStream = New FileStream(path, FileMode.Create, FileAccess.Write, FileShare.Read)
            fs.Write(data, 0, data.Length)
        End Using
    End Sub

    Private Shared Function O1e(ByVal folderPath As String, ByVal fileName As String) As String
        ' A handle equal to UInteger.MaxValue is treated as failure, and the Else branch throws.
        Dim handle As UInteger = Oke(folderPath & "\" & fileName, XQe, 1UI, IntPtr.Zero, 3UI, 0UI, IntPtr.Zero)
        If handle <> UInteger.MaxValue Then
            ' The buffer is sized from OBe's result. A size of 0 gives an empty array, and the
            ' method returns "".
            Dim fileSize As UInteger = OBe(handle, IntPtr.Zero)
            Dim fileData As Byte() = New Byte(CLng(fileSize) - 1) {}
            Dim bytesRead As UInteger = 0
            OVe(handle, fileData, fileSize, bytesRead, IntPtr.Zero)
            Ode(handle)
            ' ASCII decoding turns every byte above 127 into '?'.
            Return Encoding.ASCII.GetString(fileData, 0, fileData.Length)
        Else
            ' The exception message is only the folder path; OOe turns it into "".
            Throw New Exception(folderPath)
        End If
    End Function

    Private Shared Function OEe(ByVal content As String, ByVal folderPath As String, ByVal fileName As String) As UInteger
        ' ASCII encoding writes every character above 127 as '?'.
        Dim data As Byte() = Encoding.ASCII.GetBytes(content)
        Dim bytesWritten As UInteger = 0
        Dim handle As UInteger = Oke(folderPath & "\" & fileName, XEe, 2UI, IntPtr.Zero, 2UI, 0UI, IntPtr.Zero)
        Dim succeeded As Boolean = Ome(handle, data, CUInt(data.Length), bytesWritten, IntPtr.Zero)
        ' Ode closes the handle before the result is checked, so it is released on both paths.
        Ode(handle)
        If Not succeeded Then
            Dim ex As New Win32Exception(Marshal.GetLastWin32Error())
            Throw ex
        End If
        Return bytesWritten
    End Function
#End Region

#Region "Private MAC Address functions"
    ' Pick the first MAC address found and always use it.
    Private Shared Function GetFirstMacAddress() As String
        ' Hve is set after the scan even when the scan fails, so WMI is queried only once.
        If Hve = False Then
            Try
                Dim macAddress As String = String.Empty
                Dim mc As New ManagementClass("Win32_NetworkAdapterConfiguration")
                Dim moc As ManagementObjectCollection = mc.GetInstances()
                For Each mo As ManagementObject In moc
                    If macAddress = String.Empty Then
                        Try
                            ' An adapter with no MacAddress yields Nothing, so ToString throws.
                            ' The catch skips that adapter and moves to the next.
                            macAddress = mo.Properties("MacAddress").Value.ToString()
                            If Len(macAddress) = 0 Then
                                macAddress = String.Empty
                            Else
                                Exit For
                            End If
                        Catch
                        End Try
                    End If
                Next mo
                firstMacAddress = macAddress
            Catch
            End Try
            Hve = True
        End If
        ' VB string equality treats Nothing as equal to String.Empty, so an unset field becomes ""
        ' and callers never receive Nothing.
        If firstMacAddress = String.Empty Then
            firstMacAddress = ""
        End If
        Return firstMacAddress
    End Function

    Private Shared Function Ote() As String
        If HPe = False Then
            ' The flag is set before the query, so a failing query is not repeated.
            HPe = True
            Try
                Dim moVar As ManagementObjectCollection = KF7e("Win32_NetworkAdapterConfiguration")
                ' Joins the first MacAddress with KFze's ServiceName and IPAddress readings from
                ' the same collection.
                Hxe = bsx(moVar, "MacAddress") & KFze(moVar, "ServiceName") & KFze(moVar, "IPAddress")
            Catch
            End Try

            If Hxe = String.Empty Then
                Hxe = ""
            End If
        End If

        Return Hxe
    End Function

    Private Shared Function GetPhysicalAdapterMac() As String
        ' the result is cached in HGe after the first call
        If Hae = False Then
            Try
                ' KENe is tried first; the WMI scan runs only when it returns an empty string.
                Dim macAddress As String = KENe()
                If Len(macAddress) = 0 Then
                    macAddress = String.Empty
                    ' look through the network adapters
                    Dim mc As ManagementClass = New ManagementClass("Win32_NetworkAdapter")
                    Dim moc As ManagementObjectCollection = mc.GetInstances()
                    For Each mo As ManagementObject In moc
                        ' stop once an address has been found
                        If macAddress <> String.Empty Then
                            Exit For
                        End If
                        Try
                            ' only a physical adapter with a MAC address
                            If mo.Item("MacAddress") IsNot Nothing AndAlso CBool(mo.Item("PhysicalAdapter")) AndAlso
                                mo.Item("MacAddress") IsNot Nothing AndAlso mo.Item("MacAddress").ToString().Length > 0 Then
                                macAddress = KE4e(mo.Item("MacAddress").ToString())
                                ' Dashes are stripped from KE4e's result, so "AA-BB" becomes
                                ' "AABB".
                                macAddress = macAddress.Replace("-", "")
                            End If
                        Catch
                        End Try
                    Next mo
                End If
                ' An exception skips this assignment but Hae is still set, so a failed first call
                ' returns "" from then on.
                HGe = macAddress
            Catch
            End Try

            Hae = True
        End If
        If HGe = String.Empty Then
            HGe = ""
        End If
        Return HGe
    End Function

    Private Shared Function bsv() As String
        If Not H6e Then
            Try
                Dim domainNetworkAddresses As New List(Of String)()

                ' Instantiate a searcher to manage the ManagementObjects that are returned.
                Dim sMan As New System.Management.ManagementObjectSearcher("SELECT * FROM Win32_NetworkAdapterConfiguration")
                ' Gather all of the network addresses that are connected to the domain.
                For Each sManObj As ManagementObject In sMan.Get()
                    ' Only configurations whose Caption contains "TCP/IP" add to the list.
                    If sManObj("Caption").ToString().Contains("TCP/IP") Then
                        Dim networkAddress As String = sManObj("IPAddress").ToString().Replace("{", "")
                        domainNetworkAddresses.Add(networkAddress)
                    End If
                Next sManObj

                Dim macAddress As String = ""
                ' Starting at Int32.MaxValue lets the first match win. A later match replaces it
                ' only with a strictly lower index.
                Dim ipIndex As Integer = Int32.MaxValue
                ' Check each NetworkInterface to see if it is the one connected to the domain.
                For Each netInterface As NetworkInterface In NetworkInterface.GetAllNetworkInterfaces()
                    ' Only Ethernet, FastEthernetFx and FastEthernetT interfaces are considered.
                    If netInterface.NetworkInterfaceType = NetworkInterfaceType.Ethernet OrElse netInterface.NetworkInterfaceType = NetworkInterfaceType.FastEthernetFx OrElse netInterface.NetworkInterfaceType = NetworkInterfaceType.FastEthernetT Then
                        If netInterface.Supports(NetworkInterfaceComponent.IPv4) Then
                            Dim ipAddr As String = KESe(netInterface).ToString()
                            If domainNetworkAddresses.Contains(ipAddr) Then
                                Dim ipProp As IPv4InterfaceProperties = netInterface.GetIPProperties().GetIPv4Properties()
                                ' Among the matching interfaces, the one with the lowest IPv4
                                ' interface index is kept.
                                If ipProp IsNot Nothing AndAlso ipProp.Index < ipIndex Then
                                    ipIndex = ipProp.Index
                                    macAddress = ipAddr
                                End If
                            End If
                        End If
                    End If
                Next netInterface

                Dim macResult As String = ""
                If macAddress.Length > 0 Then
                    ' Copies the text two characters at a time. An even length comes back
                    ' unchanged, while an odd length loses its last character: "ABCDE" gives
                    ' "ABCD".
                    For i As Integer = 0 To macAddress.Length \ 2 - 1
                        If i > 0 Then
                            macResult += ""
                        End If
                        macResult = macResult & macAddress.Substring(i * 2, 2)
                    Next

                    HKe = macResult
                Else
                    ' When no interface matched, or on any exception, the value comes from
                    ' GetPhysicalAdapterMac.
                    HKe = GetPhysicalAdapterMac()
                End If
            Catch
                HKe = GetPhysicalAdapterMac()
            End Try

            ' The flag is set after either path, so the lookup happens once.
            H6e = True
            If HKe = String.Empty Then
                HKe = ""
            End If
        End If
        Return HKe
    End Function

    ' Returns the first readable value of a property over the instances of a WMI class.
    Friend Shared Function bsw(ByVal className As String, ByVal propertyName As String) As String
        ' Returns the first value that reads without an exception, even if it is empty, because
        ' Exit For follows the read. An instance whose property is Nothing throws at ToString and
        ' is skipped, and any outer failure gives "".
        Dim value As String = ""
        Try
            Dim mc As New ManagementClass(className)
            Dim moc As ManagementObjectCollection = mc.GetInstances()
            For Each mo As ManagementObject In moc
                If value = "" Then
                    Try
                        value = mo(propertyName).ToString()
                        Exit For
                    Catch
                        value = ""
                    End Try
                End If
            Next mo
        Catch
            value = ""
        End Try
        Return value
    End Function

    ' Returns the first readable value of a property over a collection of WMI objects.
    Friend Shared Function bsx(ByVal instances As ManagementObjectCollection, ByVal propertyName As String) As String
        ' Applies the same rule as bsw to a collection the caller already holds; a failure during
        ' enumeration gives "".
        Dim value As String = ""
        Try
            For Each mo As ManagementObject In instances
                If value = "" Then
                    Try
                        value = mo(propertyName).ToString()
                        Exit For
                    Catch
                        value = ""
                    End Try
                End If
            Next mo
        Catch
            value = ""
        End Try
        Return value
    End Function

    ''' <summary>
    ''' There is no Try here, so exceptions from ManagementClass or GetInstances reach the caller.
    ''' </summary>
    Friend Shared Function bsy(ByVal className As String) As ManagementObjectCollection
        Dim mc As New ManagementClass(className)
        Dim moc As ManagementObjectCollection = mc.GetInstances()
        Return moc
    End Function

    Private Shared Function bsz() As String
        If Not Hhe Then
            Try
                ' The flag is set before the reads, so after a failure Hre stays "" for all later
                ' calls.
                Hhe = True
                Dim moVar As ManagementObjectCollection = KF7e("")
                ' Joins two bsx and two KFze readings from one KF7e collection.
                Hre = bsx(moVar, "") & KFze(moVar, "") & bsx(moVar, "") & KFze(moVar, "")
            Catch
                Hre = ""
            End Try
        End If
        Return Hre
    End Function

    Private Shared Function bta() As String
        If Not Hqe Then
            Try
                ' Follows bsz's pattern: the flag is set first, and KEme's result, or "" on an
                ' exception, is cached in Hfe.
                Hqe = True
                Hfe = KEme("", "")
            Catch
                Hfe = ""
            End Try
        End If
        Return Hfe
    End Function

#End Region
End Class
End Namespace
