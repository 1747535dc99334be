Imports System.IO

Namespace Helpers
    ''' <summary>File dialog filters for media files and the copy into the contents folder.</summary>
    Friend Module FileHelper
        Private Const VideoExtensions As String = "*.avi;*.mpg;*.mpeg;*.mp4;*.wmv;*.mov;*.flv"
        Private Const AudioExtensions As String = "*.mp3;*.wav;*.wma"

        Friend Function GetVideoFilter(ByVal withExtensions As Boolean, ByVal withAllFiles As Boolean) As String
            Return FilterTail(VideoExtensions, withExtensions, withAllFiles)
        End Function

        Friend Function GetMediaFilter(ByVal withExtensions As Boolean, ByVal withAllFiles As Boolean) As String
            Return FilterTail(VideoExtensions & ";" & AudioExtensions, withExtensions, withAllFiles)
        End Function

        ' The part after the caller's label: "|<extensions>|All files|*.*".
        Private Function FilterTail(ByVal extensions As String, ByVal withExtensions As Boolean, ByVal withAllFiles As Boolean) As String
            Dim sFilter As String = ""
            If withExtensions Then sFilter = "|" & extensions
            If withAllFiles Then sFilter &= "|" & My.Resources.Resources.Dialog_AllFiles & "|*.*"
            Return sFilter
        End Function

        ''' <summary>Copies the file into basePath\subFolder (created when missing) and returns the copy's path.</summary>
        Friend Function CopyFileToFolder(ByVal sourceFile As String, ByVal basePath As String, ByVal subFolder As String) As String
            Dim folder As String = Path.Combine(basePath, subFolder.Replace("\"c, Path.DirectorySeparatorChar))
            Directory.CreateDirectory(folder)
            Dim target As String = Path.Combine(folder, Path.GetFileName(sourceFile))
            File.Copy(sourceFile, target, True)
            Return target
        End Function
    End Module
End Namespace
