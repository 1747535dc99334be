Namespace minoFen
    ''' <summary>The widget one editor holds: its assembly, class and saved start parameters.</summary>
    Public Class dzWidgetInfo
        Inherits XmlSerializableClassBase(Of dzWidgetInfo)
        Public Property AssemblyName As String = ""
        Public Property FullClassName As String = ""
        Public Property Parameters As New ParameterCollection
    End Class

    Public Class Parameter
        Public Property Name As String = ""
        Public Property Value As String = ""
    End Class

    Public Class ParameterCollection
        Inherits List(Of Parameter)
    End Class
End Namespace
