Imports System.Xml.Serialization

Namespace minoFen
    ''' <summary>
    ''' One widget assembly folder of the catalogue, read from its WidgetAssemblyInfo.xml file.
    ''' </summary>
    Public Class WidgetAssemblyInfo
        Inherits XmlSerializableClassBase(Of WidgetAssemblyInfo)
        Public Property AssemblyName As String = ""
        Public Property WidgetClasses As New List(Of WidgetClassInfo)
        <XmlIgnore> Public Property WidgetAssemblyFolder As String = ""
    End Class

    ''' <summary>One widget class; the file names are relative to the assembly folder.</summary>
    Public Class WidgetClassInfo
        Public Enum EnumAutoCompletionTarget
            All
            PopUpWidgetOnly
            WidgetControlOnly
        End Enum

        Public Property FullClassName As String = ""
        Public Property Title As String = ""
        Public Property Description As String = ""
        Public Property IconFile As String = ""
        Public Property InitParamInfos As New List(Of InitParamInfo)
        Public Property WidgetConfigEditorFile As String = ""
        Public Property ManualFile As String = ""
        Public Property Target As EnumAutoCompletionTarget
    End Class

    Public Class InitParamInfo
        Public Enum EnumParameterType
            None
            URL
            [String]
            [Integer]
            [Double]
            [Enum]
            Color
            RegX
            [Boolean]
        End Enum

        Public Property Name As String = ""
        Public Property Title As String = ""
        Public Property Description As String = ""
        Public Property DefaultValue As String = ""
        Public Property ParamType As EnumParameterType
        Public Property ParamTypeData As String = ""
    End Class
End Namespace
