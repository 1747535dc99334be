Imports Syncfusion.Windows.Forms.Grid

Namespace wizDeepClickEditor.ButtonEditCell
    Public Class ButtonEditCellRenderer
        Inherits GridTextBoxCellRenderer

        Public Sub New(ByVal grid As GridControlBase, ByVal cellModel As GridCellModelBase)
            MyBase.New(grid, cellModel)
            AddButton(New ButtonEditCellButton(Me))
        End Sub

        ''' Calculates the placement and sizes of various rectangles within the cell.
        ''' The row index of the affected cell.
        ''' The column index of the affected cell.
        ''' The effective style information for the affected cell.
        ''' The innerBounds parameter is the rectangle of the main control.
        ''' There may be more controls to be displayed inside the main control.
        ''' In addition to main control, they are called buttons and each of them may
        ''' trigger some action when clicked. A button may be either pushed or marked
        ''' depending on the button style. An information deducted from the style is
        ''' stored to an array of Boolean values called buttonStates. This handles multistate
        ''' buttons.
        ''' The length of this array shows the number of buttons your cell renderer wants
        ''' to handle. The same length you should give to innerBounds parameter.
        ''' The application is responsible to increasing the actual length of this array
        ''' depending on the length you return to here.
        Protected Overrides Function OnLayout(ByVal rowIndex As Integer, ByVal colIndex As Integer, ByVal style As GridStyleInfo, ByVal innerBounds As Rectangle, ByVal buttonsBounds() As Rectangle) As Rectangle
            Dim propertiesObj As ButtonEditStyleProperties = New ButtonEditStyleProperties(style)

            Dim nowOnTheLeft As Integer = 0

            Dim isRightToLeft As Boolean = False
            ' AndAlso binds tighter than OrElse. The cell reads right to left if the grid inherits
            ' direction and is right-to-left, or if the style forces Yes.
            If Me.Grid.RightToLeft = System.Windows.Forms.RightToLeft.Inherit AndAlso Me.Grid.IsRightToLeft() OrElse style.RightToLeft = System.Windows.Forms.RightToLeft.Yes Then
                isRightToLeft = True
            End If

            ' The button sits at the physical left when IsLeft is set in a left-to-right cell, or
            ' IsLeft is clear in a right-to-left cell. Otherwise it sits at the right.
            If propertiesObj.ButtonEditInfo.IsLeft Xor isRightToLeft Then
                ' The button is Width wide and 20 high, centred in a left strip. With bounds
                ' 0..100 and Width 20, the button is at 0..20 and the text area becomes 20..100.
                buttonsBounds(0) = GridUtil.CenterInRect(Rectangle.FromLTRB(innerBounds.Left, innerBounds.Top, innerBounds.Left + propertiesObj.ButtonEditInfo.Width, innerBounds.Bottom), New Size(propertiesObj.ButtonEditInfo.Width, 20))
                innerBounds.Width -= propertiesObj.ButtonEditInfo.Width
                innerBounds.Offset(propertiesObj.ButtonEditInfo.Width, 0)
            Else
                ' The right strip takes the button, so the text area keeps its left edge and only
                ' narrows.
                buttonsBounds(0) = GridUtil.CenterInRect(Rectangle.FromLTRB(innerBounds.Right - propertiesObj.ButtonEditInfo.Width, innerBounds.Top, innerBounds.Right, innerBounds.Bottom), New Size(propertiesObj.ButtonEditInfo.Width, 20))
                innerBounds.Width -= propertiesObj.ButtonEditInfo.Width
            End If

            Return innerBounds
        End Function

    End Class
End Namespace
