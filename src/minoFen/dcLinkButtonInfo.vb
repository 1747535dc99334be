Namespace minoFen
    ''' <summary>
    ''' Stores a link button's type and target string, read from and written to XML through
    ''' XmlSerializableClassBase.
    ''' </summary>
    Public Class dcLinkButtonInfo
        Inherits XmlSerializableClassBase(Of dcLinkButtonInfo)

        Public Enum EnumLinkType
            Internal
            External
            File
            Email
        End Enum

        ''' <summary>
        ''' XmlSerializer writes this value by its member name, so renaming EnumLinkType members
        ''' breaks saved XML.
        ''' </summary>
        Public LinkType As EnumLinkType
        Public Target As String = ""
    End Class
End Namespace
