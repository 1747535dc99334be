Imports System.IO
Imports System.Xml.Serialization

Namespace minoFen
    ''' <summary>
    ''' Base of the XML data classes: LoadFromXML reads one from its XML text and ToXML writes it.
    ''' </summary>
    Public Class XmlSerializableClassBase(Of T)
        Public Shared Function LoadFromXML(ByVal xml As String) As T
            Using reader As New StringReader(xml)
                Return CType(New XmlSerializer(GetType(T)).Deserialize(reader), T)
            End Using
        End Function

        Public Function ToXML() As String
            Using writer As New StringWriter()
                Dim serializer As New XmlSerializer(GetType(T))
                serializer.Serialize(writer, Me)
                Return writer.ToString()
            End Using
        End Function
    End Class
End Namespace
