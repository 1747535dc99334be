' Launches two companion executables that sit in the application's base directory, passing each a
' command line built from a format string, and can block until the launched program exits. Both
' launch routines follow the same path: check that the file exists, fill in the process start
' settings, pause through Wait, start the process, optionally wait for it to exit, then dispose
' it. Wait keeps window messages flowing while it pauses, so the interface stays responsive during
' the short delay.
Option Explicit On
Option Strict Off

#Region "Imports"

Imports System.IO

#End Region

Namespace Sync

Module PublicModule
#Region "Public Methods"

    Friend Sub RunDocZoomConfigEditor(ByVal cDocZoomConfigEditorExeFullPath As String, ByVal cDocZoomConfigFullPath As String, ByVal bWaitForProcessEnds As Boolean)
        Dim cDocZoomConfigEditorAppName As String
        Dim oDocZoomConfigEditorProcess As Process
        Dim oDocZoomConfigEditorProcessStartInfo As ProcessStartInfo

        ' If aXe.aVe.bro(1000) returns True, the method returns before any check or launch; the
        ' installer routine has no such guard.
        If aXe.aVe.bro(1000) Then
            Exit Sub
        End If

        ' The editor is looked up next to this application's own binaries;
        ' cDocZoomConfigEditorExeFullPath is only passed on in the arguments.
        cDocZoomConfigEditorAppName = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, aXe.aVe.brq(14676))

        'Check DocZoomConfigEditor exists
        If Not File.Exists(cDocZoomConfigEditorAppName) Then
            MsgBox(My.Resources.MSG_DocZoomConfigEditorNotFound, MsgBoxStyle.Critical, Application.ProductName)
            Exit Sub
        End If

        oDocZoomConfigEditorProcess = New Process
        oDocZoomConfigEditorProcessStartInfo = oDocZoomConfigEditorProcess.StartInfo
        oDocZoomConfigEditorProcessStartInfo.FileName = cDocZoomConfigEditorAppName
        ' Four values fill the format string: another string from aXe.aVe.brq, the given exe path,
        ' that same path with a suffix appended, and the config path.
        oDocZoomConfigEditorProcessStartInfo.Arguments = String.Format(aXe.aVe.brq(14680), aXe.aVe.brq(14684), cDocZoomConfigEditorExeFullPath, cDocZoomConfigEditorExeFullPath & aXe.aVe.brq(14688), cDocZoomConfigFullPath)
        ' Clearing the local only drops this alias; the settings remain on the Process object's
        ' StartInfo.
        oDocZoomConfigEditorProcessStartInfo = Nothing

        Wait(0.1)
        If oDocZoomConfigEditorProcess.Start() Then
            If bWaitForProcessEnds Then
                'It must wait the DocZoomConfigEditor exit, to let "recognize with new configuration" process continue
                oDocZoomConfigEditorProcess.WaitForExit()
            End If
        Else
            MsgBox(My.Resources.MSG_RelatedAppNotStarted, MsgBoxStyle.Information, Nothing)
        End If
        ' Disposing releases only this object's handle; a program that was not waited on keeps
        ' running.
        oDocZoomConfigEditorProcess.Dispose()
    End Sub

    Friend Sub RunDocZoomInstaller(ByVal cDocZoomInstallerExeFullPath As String, ByVal cDocZoomConfigFullPath As String, ByVal bWaitForProcessEnds As Boolean)
        Dim cDocZoomInstallerAppName As String
        Dim oDocZoomInstallerProcess As Process
        Dim oDocZoomInstallerProcessStartInfo As ProcessStartInfo

        cDocZoomInstallerAppName = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, aXe.aVe.brq(14692))

        'Check DocZoomInstaller exists
        If Not File.Exists(cDocZoomInstallerAppName) Then
            MsgBox(My.Resources.MSG_DocZoomInstallerNotFound, MsgBoxStyle.Critical, Application.ProductName)
            Exit Sub
        End If

        oDocZoomInstallerProcess = New Process
        oDocZoomInstallerProcessStartInfo = oDocZoomInstallerProcess.StartInfo
        oDocZoomInstallerProcessStartInfo.FileName = cDocZoomInstallerAppName
        ' Only two values fill this format string: the installer exe path and the config path.
        oDocZoomInstallerProcessStartInfo.Arguments = String.Format(aXe.aVe.brq(14696), cDocZoomInstallerExeFullPath, cDocZoomConfigFullPath)
        oDocZoomInstallerProcessStartInfo = Nothing

        Wait(0.1)
        If oDocZoomInstallerProcess.Start() Then
            If bWaitForProcessEnds Then
                'It must wait the DocZoomInstaller exit, to let "recognize with new configuration" process continue
                oDocZoomInstallerProcess.WaitForExit()
            End If
        Else
            MsgBox(My.Resources.MSG_RelatedAppNotStarted, MsgBoxStyle.Information, Nothing)
        End If
        oDocZoomInstallerProcess.Dispose()
    End Sub

    ''' <summary>
    ''' Polls the seconds-since-midnight timer and calls DoEvents on every pass; a negative duration
    ''' returns at once.
    ''' </summary>
    Friend Sub Wait(ByVal nSeconds As Single)
        Dim starttime As Double

        If nSeconds < 0 Then
            Exit Sub
        End If

        starttime = DateAndTime.Timer
        Do While DateAndTime.Timer - starttime < nSeconds
            Application.DoEvents() 'Yield to other processes
            'Timer restarts at midnight
            If DateAndTime.Timer < starttime Then
                ' Shifting the start back one day keeps the elapsed time right across midnight: a
                ' start of 86399.95 and a current reading of 0.05 give a start of -0.05, so 0.1
                ' seconds have elapsed.
                starttime -= 86400
            End If
        Loop
    End Sub

#End Region
End Module
End Namespace
