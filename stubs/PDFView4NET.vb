' Stand-in for O2S PDFView4NET (a paid PDF viewer): an in-memory document of pages and
' annotations with the members this program uses; nothing is read, written or rendered.
Namespace O2S.Components.PDFView4NET
    Public Class PDFDocument
        Public ReadOnly Pages As New List(Of PDFPage)
    End Class

    Public Class PDFPage
        Public ReadOnly Annotations As New List(Of Global.O2S.Components.PDFView4NET.Annotations.PDFAnnotation)
    End Class

    Public Class PDFRectangle
        Public ReadOnly LLX, LLY, URX, URY As Double

        Public Sub New(ByVal llx As Double, ByVal lly As Double, ByVal urx As Double, ByVal ury As Double)
            Me.LLX = llx : Me.LLY = lly : Me.URX = urx : Me.URY = ury
        End Sub
    End Class
End Namespace

Namespace O2S.Components.PDFView4NET.Annotations
    Public Class PDFAnnotation
        Public Property PDFRectangle As PDFRectangle
    End Class

    Public Class PDFRectangleAnnotation
        Inherits PDFAnnotation
        Public Property Author As String
        Public Property Contents As String
    End Class
End Namespace
