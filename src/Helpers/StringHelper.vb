Imports System.IO

Namespace Helpers
    Friend Module StringHelper
        ''' <summary>
        ''' Decodes what TextEncoder.Encode encoded.
        ''' </summary>
        Friend Function Decode(ByVal text As String) As String
            Return System.Text.Encoding.UTF8.GetString(Convert.FromBase64String(text))
        End Function

        ''' <summary>
        ''' UNC paths: \\server\share… or //server/share…
        ''' </summary>
        Friend Function IsNetworkPath(ByVal filePath As String) As Boolean
            Return filePath.StartsWith("\\") OrElse filePath.StartsWith("//")
        End Function

        ''' <summary>
        ''' Rooted local paths: a drive letter ("C:\…"), or "/…" where that is the system's root.
        ''' </summary>
        Friend Function IsLocalDrivePath(ByVal filePath As String) As Boolean
            If filePath.Length >= 3 AndAlso Char.IsLetter(filePath(0)) AndAlso filePath.Substring(1, 2) = ":\" Then Return True
            Return Path.DirectorySeparatorChar = "/"c AndAlso filePath.StartsWith("/") AndAlso Not IsNetworkPath(filePath)
        End Function
    End Module
End Namespace
