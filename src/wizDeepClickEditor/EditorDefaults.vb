' Shared editor defaults, set once by the shared constructor: factors 3 and 1.5, index -1, and
' text from aXe.aVe.brq.
Imports Microsoft.VisualBasic
Imports System

Namespace wizDeepClickEditor
Friend Class EditorDefaults
    Friend Shared LargeFactor As Double
    Friend Shared SmallFactor As Double
    Friend Shared DefaultIndex As Integer
    Friend Shared DefaultText As String

    Shared Sub New()
        LargeFactor = 3
        SmallFactor = 1.5
        DefaultIndex = -1
        DefaultText = aXe.aVe.brq(14628)
    End Sub
End Class
End Namespace
