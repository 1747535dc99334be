' Keeps an in-memory list of folder paths read from a file under the user's application data
' folder, and writes the list back. Load runs only when aXe.aVe.bro(980) returns True and the file
' exists. It keeps each line that names an existing directory and drops duplicates that differ
' only by case. It then replaces the list and calls Save, which rewrites the file with the cleaned
' list.
Imports Microsoft.VisualBasic

Namespace History
''' <summary>
''' This module handle the full path user folders recently used by user
''' </summary>
''' <remarks></remarks>
Friend Module RecentFolders
    Private ReadOnly historyFilePath As String = System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), aXe.aVe.brq(14612))
    Private folderList As List(Of String) = New List(Of String)()

    Friend ReadOnly Property Folders() As List(Of String)
        Get
            ' Returns the live list rather than a copy. Load clears it, so entries added through
            ' this property are lost on the next Load.
            Return folderList
        End Get
    End Property

    Friend Sub Load()
        If aXe.aVe.bro(980) Then
            If System.IO.File.Exists(historyFilePath) Then
                Dim foundFolders As Dictionary(Of String, String) = New Dictionary(Of String, String)()

                ' True lets the reader pick the encoding from a byte order mark when the file has
                ' one.
                Using reader As System.IO.StreamReader = New System.IO.StreamReader(historyFilePath, True)
                    Dim line As String = ""
                    While reader.Peek() >= 0
                        line = reader.ReadLine().Trim()

                        ' Keys are lower-cased, so "C:\A" and "c:\a" count once and the first
                        ' spelling read is kept. Blank lines fail Directory.Exists and are
                        ' skipped.
                        If System.IO.Directory.Exists(line) AndAlso Not foundFolders.ContainsKey(line.ToLower()) Then
                            foundFolders.Add(line.ToLower(), line)
                        End If
                    End While
                    reader.Close()
                End Using

                folderList.Clear()
                For Each key As String In foundFolders.Keys
                    folderList.Add(foundFolders(key))
                Next
                ' Rewriting the file here removes vanished and duplicate folders from it.
                Save()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Save the list of paths to config file
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Save()
        ' Save the history file
        Using writer _
            As System.IO.StreamWriter = New System.IO.StreamWriter(historyFilePath, False, System.Text.
                Encoding.UTF8)
            For Each folder As String In folderList
                writer.WriteLine(folder)
            Next
            writer.Close()

        End Using
    End Sub
End Module
End Namespace
