' Manages a list of recently used paths, stored one per line in a file the caller names and capped
' at MaxCount entries. Load runs only when aXe.aVe.bro(984) returns True. It keeps lines that name
' existing directories, drops duplicates that differ only by case, trims the oldest entries from
' the front and saves the result. Save returns at once when aXe.aVe.bro(988) is True. Otherwise it
' applies the same cap and overwrites the file in UTF-8.
Imports System
Imports Microsoft.VisualBasic
Imports System.Collections.Generic

Namespace History
''' <summary>
''' This class handle the recently used paths list
''' </summary>
''' <remarks></remarks>
Friend Class RecentPathsHistory
    Private itemList As List(Of String) = New List(Of String)()
    Friend HistoryFilePath As String = ""
    ''' <summary>
    ''' Entries past this cap are removed from index 0, so the front of the list holds the oldest
    ''' paths.
    ''' </summary>
    Friend MaxCount As Integer = 15

    Friend ReadOnly Property Items() As List(Of String)
        Get
            Return itemList
        End Get
    End Property

    Friend Sub New(ByVal filePath As String)
        HistoryFilePath = filePath
    End Sub

    Friend Sub Load()
        If aXe.aVe.bro(984) Then
            If System.IO.File.Exists(HistoryFilePath) Then
                Dim foundPaths As Dictionary(Of String, String) = New Dictionary(Of String, String)()

                Using reader As System.IO.StreamReader = New System.IO.StreamReader(HistoryFilePath, True)
                    Dim line As String = ""
                    While reader.Peek() >= 0
                        line = reader.ReadLine().Trim()

                        If System.IO.Directory.Exists(line) AndAlso Not foundPaths.ContainsKey(line.ToLower()) Then
                            foundPaths.Add(line.ToLower(), line)
                        End If
                    End While
                    reader.Close()
                End Using

                itemList.Clear()
                For Each key As String In foundPaths.Keys
                    itemList.Add(foundPaths(key))
                Next

                ' With 18 items and MaxCount 15, the loop runs 3 times, each time removing index
                ' 0, which leaves the last 15.
                If itemList.Count > MaxCount Then
                    For index As Integer = 1 To (itemList.Count - MaxCount)
                        itemList.RemoveAt(0)
                    Next
                End If
                ' Save the history file
                Save()
            End If
        End If
    End Sub

    Friend Sub Save()
        If aXe.aVe.bro(988) Then
            Return
        End If
        ' Remove the oldest if the history have more items than the max limit of history
        If itemList.Count > MaxCount Then
            ' Taken before the loop because Count shrinks with each RemoveAt.
            Dim excess As Integer = (itemList.Count - MaxCount)
            For index As Integer = 1 To excess
                itemList.RemoveAt(0)
            Next
        End If
        ' Save the history file
        Using writer As System.IO.StreamWriter = New System.IO.StreamWriter(HistoryFilePath, False, System.Text.Encoding.UTF8)
            For Each item As String In itemList
                writer.WriteLine(item)
            Next
            writer.Close()
        End Using
    End Sub
End Class
End Namespace
