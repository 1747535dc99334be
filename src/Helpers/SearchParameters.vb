' Holds a search's flag, text and page index, and Describe builds one text from them by joining
' three strings from aXe.aVe.brq with the field values.
Imports Microsoft.VisualBasic
Imports System

Namespace Helpers
''' <summary>
''' Search Input Parameter
''' </summary>
''' <remarks></remarks>
Friend Class SearchParameters
    Friend SearchFlag As Boolean
    Friend SearchText As String
    Friend PageIndex As Integer
    Friend Sub New(ByVal flag As Boolean)
        ' This overload always leaves SearchText empty and PageIndex 0.
        SearchFlag = flag
        SearchText = ""
    End Sub
    Friend Sub New(ByVal flag As Boolean, ByVal text As String, ByVal page As Integer)
        SearchFlag = flag
        SearchText = text
        PageIndex = page
    End Sub
    Friend Function Describe() As String
        ' Six slots, indexes 0 to 5. String.Concat joins them with no separator, so any spacing
        ' must come from the brq strings.
        Dim parts(5) As String
        parts(0) = aXe.aVe.brq(14616)
        parts(1) = SearchFlag.ToString()
        parts(2) = aXe.aVe.brq(14620)
        parts(3) = SearchText
        parts(4) = aXe.aVe.brq(14624)
        parts(5) = CStr(PageIndex)
        Return String.Concat(parts)
    End Function
End Class
End Namespace
