Namespace minoFen
    ''' <summary>
    ''' Root of the template catalogue, holding categories that each hold items, loaded and saved as
    ''' XML.
    ''' </summary>
    Public Class dcTemplateInfo
        Inherits XmlSerializableClassBase(Of dcTemplateInfo)
        Public dcTemplateCategories As New List(Of dcTemplateCategory)
    End Class

    Public Class dcTemplateCategory
        Public Name As String = ""
        Public Description As String = ""
        Public ImageIndex As Integer
        ''' <summary>
        ''' XmlSerializer names each element after its public field, so renaming this field stops
        ''' existing XML from loading its items.
        ''' </summary>
        Public dcTempateItems As New List(Of dcTemplateItem)
    End Class

    Public Class dcTemplateItem
        Public ID As String = ""
        Public Title As String = ""
        Public Description As String = ""
        Public ImageIndex As Integer
    End Class
End Namespace
