Imports Syncfusion.Windows.Forms.Grid

Namespace wizDeepClickEditor.ButtonEditCell
    ''' <summary>
    ''' The cell model of "ButtonEditCell" cells: a text box with one button, drawn by
    ''' ButtonEditCellRenderer. Listeners of DrawButtonFace may draw the button face themselves.
    ''' </summary>
    Public Class ButtonEditCellModel
        Inherits GridTextBoxCellModel

        Public Event DrawButtonFace As EventHandler(Of GridDrawButtonFaceEventArgs)

        Public Sub New(ByVal grid As GridModel)
            MyBase.New(grid)
        End Sub

        Public Overrides Function CreateRenderer(ByVal control As GridControlBase) As GridCellRendererBase
            Return New ButtonEditCellRenderer(control, Me)
        End Function

        Public Sub RaiseDrawButtonFace(ByVal e As GridDrawButtonFaceEventArgs)
            RaiseEvent DrawButtonFace(Me, e)
        End Sub
    End Class
End Namespace
