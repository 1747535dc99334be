Imports System.IO
Imports System.Text

Namespace aye
Partial Friend Class aWe
    ' Managed versions of the Win32 calls the code was written against (CreateFile, GetFileSize,
    ' ReadFile, WriteFile, CloseHandle, GetModuleFileName, ShowWindow, GetCurrentProcess,
    ' TerminateProcess), with their arguments. File handles index a table of open streams.
    Private Shared ReadOnly fileHandles As New Dictionary(Of UInteger, FileStream)
    Private Shared lastHandle As UInteger

    ' Returns UInteger.MaxValue (INVALID_HANDLE_VALUE) when the file cannot be opened. The creation
    ' and share values are those of FileMode and FileShare.
    Private Shared Function Oke(ByVal fileName As String, ByVal access As UInteger, ByVal share As UInteger, ByVal security As IntPtr, ByVal creation As UInteger, ByVal flags As UInteger, ByVal template As IntPtr) As UInteger
        Dim mode As FileAccess = 0
        If (access And XQe) <> 0 Then mode = mode Or FileAccess.Read
        If (access And XEe) <> 0 Then mode = mode Or FileAccess.Write
        Try
            Dim stream As New FileStream(fileName, CType(creation, FileMode), mode, CType(share, FileShare))
            SyncLock fileHandles
                lastHandle += 1UI
                fileHandles(lastHandle) = stream
                Return lastHandle
            End SyncLock
        Catch
            Return UInteger.MaxValue
        End Try
    End Function

    Private Shared Function OpenStream(ByVal handle As UInteger) As FileStream
        SyncLock fileHandles
            Return fileHandles(handle)
        End SyncLock
    End Function

    Private Shared Function OBe(ByVal handle As UInteger, ByVal sizeHigh As IntPtr) As UInteger
        Return CUInt(OpenStream(handle).Length)
    End Function

    Private Shared Function OVe(ByVal handle As UInteger, ByVal buffer As Byte(), ByVal count As UInteger, ByRef read As UInteger, ByVal overlapped As IntPtr) As Boolean
        Try
            read = CUInt(OpenStream(handle).Read(buffer, 0, CInt(count)))
            Return True
        Catch
            Return False
        End Try
    End Function

    Private Shared Function Ome(ByVal handle As UInteger, ByVal data As Byte(), ByVal count As UInteger, ByRef written As UInteger, ByVal overlapped As IntPtr) As Boolean
        Try
            OpenStream(handle).Write(data, 0, CInt(count))
            written = count
            Return True
        Catch
            Return False
        End Try
    End Function

    Private Shared Function Ode(ByVal handle As UInteger) As Boolean
        Dim stream As FileStream = Nothing
        SyncLock fileHandles
            If Not fileHandles.TryGetValue(handle, stream) Then Return False
            fileHandles.Remove(handle)
        End SyncLock
        stream.Dispose()
        Return True
    End Function

    ' Module handle zero names the program's own file.
    Private Shared Function O6e(ByVal hModule As IntPtr, ByVal fileName As StringBuilder, ByVal size As Integer) As Integer
        Dim name As String = Process.GetCurrentProcess().MainModule.FileName
        fileName.Append(name)
        Return name.Length
    End Function

    ' Shows or hides the window (on its own thread).
    Friend Shared Function Oae(ByVal hWnd As IntPtr, ByVal visible As Boolean) As Boolean
        Dim window As Control = Control.FromHandle(hWnd)
        If window Is Nothing Then Return False
        window.BeginInvoke(New MethodInvoker(Sub() window.Visible = visible))
        Return True
    End Function

    Friend Shared Function Ohe() As IntPtr
        Return Process.GetCurrentProcess().Handle
    End Function

    ' Ends the process; the only handle ever passed is Ohe's, the current process.
    Friend Shared Function Ore(ByVal hProcess As IntPtr, ByVal exitCode As Integer) As Boolean
        Environment.Exit(exitCode)
        Return True
    End Function
End Class
End Namespace
