' Shifts a PDF annotation by a given distance in one of four directions. Each move replaces the
' annotation's rectangle with a new one whose lower-left and upper-right corners are offset by the
' same amount, so its size stays the same. One shared instance is created on first request and
' reused.
Imports O2S.Components.PDFView4NET
Imports O2S.Components.PDFView4NET.Annotations

Namespace AnnotationTools
    Friend Class AnnotationMover

        Private Shared instance As AnnotationMover

        Protected Sub New()
        End Sub

        ''' <summary>
        ''' Creates the instance on the first call and returns that same object afterwards.
        ''' </summary>
        Friend Shared Function GetInstance() As AnnotationMover
            If instance Is Nothing Then
                instance = New AnnotationMover()
            End If
            Return instance
        End Function

        ''' <summary>
        ''' A Nothing annotation is ignored. A negative distance moves the other way: LLX 100, URX
        ''' 150 and distance -10 give 110 and 160.
        ''' </summary>
        Friend Sub MoveLeft(ByRef annotation As PDFAnnotation, ByVal distance As Double)
            If annotation Is Nothing Then
                Return
            End If
            annotation.PDFRectangle = New PDFRectangle(annotation.PDFRectangle.LLX - distance, annotation.PDFRectangle.LLY, annotation.PDFRectangle.URX - distance, annotation.PDFRectangle.URY)
        End Sub

        Friend Sub MoveRight(ByVal annotation As PDFAnnotation, ByVal distance As Double)
            If annotation Is Nothing Then
                Return
            End If
            annotation.PDFRectangle = New PDFRectangle(annotation.PDFRectangle.LLX + distance, annotation.PDFRectangle.LLY, annotation.PDFRectangle.URX + distance, annotation.PDFRectangle.URY)
        End Sub

        Friend Sub MoveUp(ByVal annotation As PDFAnnotation, ByVal distance As Double)
            If annotation Is Nothing Then
                Return
            End If
            ' Up adds to both Y values because PDF coordinates start at the lower left.
            annotation.PDFRectangle = New PDFRectangle(annotation.PDFRectangle.LLX, annotation.PDFRectangle.LLY + distance, annotation.PDFRectangle.URX, annotation.PDFRectangle.URY + distance)
        End Sub

        Friend Sub MoveDown(ByVal annotation As PDFAnnotation, ByVal distance As Double)
            If annotation Is Nothing Then
                Return
            End If
            annotation.PDFRectangle = New PDFRectangle(annotation.PDFRectangle.LLX, annotation.PDFRectangle.LLY - distance, annotation.PDFRectangle.URX, annotation.PDFRectangle.URY - distance)
        End Sub

    End Class
End Namespace
