Namespace minoFen
    ''' <summary>
    ''' Holds a list of command strings, read from and written to XML through
    ''' XmlSerializableClassBase.
    ''' </summary>
    Public Class dzCommandAutoCompleteInfo
        Inherits XmlSerializableClassBase(Of dzCommandAutoCompleteInfo)
        Public dzCommandAutoCompleteStrings As New List(Of dzCommandAutoCompleteString)
    End Class

    Public Class dzCommandAutoCompleteString
        Public CommandString As String = ""
    End Class
End Namespace
