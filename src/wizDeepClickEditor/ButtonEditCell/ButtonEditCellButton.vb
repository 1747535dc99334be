Option Strict On
Option Explicit On
#Region "Imports Statements"
Imports System.Drawing.Text

Imports Syncfusion.Drawing
Imports Syncfusion.Windows.Forms.Grid

#End Region

Namespace wizDeepClickEditor.ButtonEditCell
#Region "ButtonEditCellButton Class"

    ''' <summary>
    ''' Represents a class that handles the drawing of a button.
    ''' </summary>
    Public Class ButtonEditCellButton
        Inherits GridCellButton
#Region "Fields"
        ' private fields
        Private Shared imageIcon As GridIconPaint
#End Region

#Region "Constructor"
        Shared Sub New()
            ' One icon painter is built once for the type and shared by every button instance.
            imageIcon = New GridIconPaint("", GetType(ButtonEditCellButton).Assembly)
        End Sub

        ''' <summary>
        ''' Creates new instance of ButtonEditCellButton class
        ''' </summary>
        Public Sub New(ByVal control As GridTextBoxCellRenderer)
            MyBase.New(control)
        End Sub
#End Region

#Region "Drawing"
        ''' <summary>
        ''' Draws this object on the specified device context.
        ''' </summary>
        ''' <param name="g">A <see cref="System.Drawing.Graphics"/> object specifies the device context
        ''' to draw this object on.</param>
        ''' <param name="rowIndex">The row of the grid where current cell is drawn.</param>
        ''' <param name="colIndex">The column of the grid where current cell is drawn.</param>
        ''' <param name="bActive">Specifies whether the cell is active or not.</param>
        ''' <param name="style">A <see cref="Syncfusion.Windows.Forms.Grid.GridStyleInfo"/> object that represents the style of current cell.</param>
        Public Overrides Sub Draw(ByVal g As Graphics, ByVal rowIndex As Integer, ByVal colIndex As Integer, ByVal bActive As Boolean, ByVal style As GridStyleInfo)
            Dim isMouseHovering As Boolean = IsHovering(rowIndex, colIndex)
            Dim mouseDown As Boolean = IsMouseDown(rowIndex, colIndex)
            Dim buttonEditStyle As New ButtonEditStyleProperties(style)

            ' if the button is disabled, it is drawn inactive and flat
            Dim isDisabled As Boolean = Not buttonEditStyle.ButtonEditInfo.Enabled
            Dim buttonState As ButtonState = ButtonState.Normal

            If isDisabled Then
                ' A disabled button is still marked Pushed below while the mouse is down, so the
                ' face code sees both flags.
                buttonState = buttonState Or ButtonState.Inactive Or ButtonState.Flat
            ElseIf Not isMouseHovering Then
                ' flat look until the mouse is over the cell
                If Not mouseDown Then
                    ' The button looks flat only when the mouse is neither over it nor pressed.
                    ' Hovering alone leaves it Normal, which draws a raised frame.
                    buttonState = buttonState Or ButtonState.Flat
                End If
            End If

            ' to show feedback when the button is
            ' clicked: draw the button as pushed in
            If mouseDown Then
                buttonState = buttonState Or ButtonState.Pushed
            End If

            ' The frame is drawn first so the face paints over it.
            DrawButton(g, Bounds, buttonState, style)
            DrawButtonFace(g, buttonState, style)
        End Sub

        ''' <summary>
        ''' Draws the button face.
        ''' </summary>
        ''' <param name="g">A <see cref="Graphics"/> object</param>
        ''' <param name="buttonState"> A combination of <see cref="System.Windows.Forms.ButtonState"/> flags that specify the appearance of the button.</param>
        ''' <param name="style">A <see cref="GridStyleInfo"/> that represents the style of DropDown Button.</param>
        ''' <remarks> Override this method to draw your own button face .
        ''' You can draw your button face by default drawing or you can draw by yourself.</remarks>
        Protected Overridable Sub DrawButtonFace(ByVal g As Graphics, ByVal buttonState As ButtonState, ByVal style As GridStyleInfo)
            ' build the drawing event arguments
            Dim drawArgs As New GridDrawButtonFaceEventArgs(Me, g, style, style.CellIdentity.RowIndex, style.CellIdentity.ColIndex)

            ' call the event so that a custom face can
            ' be drawn by the customer.
            OnDrawButtonFace(drawArgs)

            ' if the drawing event is handled
            ' then skip drawing the default button face
            If drawArgs.Handled Then
                ' A handler that sets Handled must draw the whole face, because the default face
                ' is then skipped entirely.
                Return
            End If

            DrawDefaultButtonFace(g, buttonState, style)
        End Sub

        ''' <summary>
        ''' OnDrawButtonFace raises the overridable Draw button face event.
        ''' </summary>
        ''' <param name="e">Event arguments</param>
        ''' <remarks>Override this method to draw the DropDown button face.
        ''' For Example refer DrawButtonFace event.
        ''' </remarks>
        Protected Overridable Sub OnDrawButtonFace(ByVal e As GridDrawButtonFaceEventArgs)
            ' The owner's model must be a ButtonEditCellModel. Otherwise the cast yields Nothing
            ' and raising the event fails.
            TryCast(Owner.Model, ButtonEditCellModel).RaiseDrawButtonFace(e)
        End Sub

        ''' <summary>
        ''' Draws the default button face: a symbol or an image according to the button type,
        ''' or the button text on its back color.
        ''' </summary>
        ''' <param name="g">A Graphics object</param>
        ''' <param name="buttonState">A combination of System.Windows.Forms.ButtonState flags that specify the appearance of the cell button.</param>
        ''' <param name="style">A <see cref="GridStyleInfo"/> that represents the style of DropDown Button.</param>
        Public Sub DrawDefaultButtonFace(ByVal g As Graphics, ByVal buttonState As ButtonState, ByVal style As GridStyleInfo)
            Dim BEStyle As New ButtonEditStyleProperties(style)
            Dim outerRect As Rectangle = Bounds
            ' The button rectangle is inset 1 pixel at the left and top and 2 at the right and
            ' bottom. For example, bounds (0,0)-(20,16) give (1,1)-(18,14), which is 17 by 13.
            Dim buttonRect As Rectangle = Rectangle.FromLTRB(outerRect.Left + 1, outerRect.Top + 1, outerRect.Right - 2, outerRect.Bottom - 2)

            ' disabled means mimic a disabled control
            Dim isDisabled As Boolean = Not BEStyle.ButtonEditInfo.Enabled
            Dim drawPushed As Boolean = ((buttonState And ButtonState.Pushed) <> 0)
            Dim offset As Point = Point.Empty
            If drawPushed Then
                ' A pushed button shifts its symbol one pixel right and down to look pressed in.
                offset = New Point(1, 1)
            End If

            ' Any type other than None draws only a symbol or an image and returns. The back color
            ' and the text are used only when the type is None.
            If BEStyle.ButtonEditInfo.ButtonEditType <> ButtonType.None Then
                Dim faceString As String
                ' Each type maps to a glyph string for the shared icon painter. Types without a
                ' case fall through to Case Else.
                Select Case BEStyle.ButtonEditInfo.ButtonEditType
                    Case ButtonType.Up
                        faceString = ""
                    Case ButtonType.Redo
                        faceString = ""
                    Case ButtonType.Down
                        faceString = ""
                    Case ButtonType.Left
                        faceString = ""
                    Case ButtonType.Leftend
                        faceString = ""
                    Case ButtonType.Browse
                        faceString = ""
                    Case ButtonType.Check
                        faceString = ""
                    Case ButtonType.Right
                        faceString = ""
                    Case ButtonType.Rightend
                        faceString = ""
                    Case ButtonType.Undo
                        faceString = ""
                    Case Else
                        faceString = ""
                End Select

                ' The Image type draws the image, or nothing when no image is set. It never falls
                ' through to the glyph.
                If BEStyle.ButtonEditInfo.ButtonEditType = ButtonType.Image Then
                    If BEStyle.ButtonEditInfo.Image IsNot Nothing Then
                        ' draw pushed button face
                        If drawPushed Then
                            ' The image is drawn 4 pixels smaller than the bounds, at a 1-pixel
                            ' offset when pushed and a 2-pixel offset otherwise. For example, 20
                            ' by 16 bounds give a 16 by 12 image at (1,1) or (2,2).
                            DrawingUtils.DrawImage(g, BEStyle.ButtonEditInfo.Image, CSng(Bounds.X + 1), CSng(Bounds.Y + 1), CSng(Bounds.Width - 4), CSng(Bounds.Height - 4))
                        Else
                            DrawingUtils.DrawImage(g, BEStyle.ButtonEditInfo.Image, CSng(Bounds.X + 2), CSng(Bounds.Y + 2), CSng(Bounds.Width - 4), CSng(Bounds.Height - 4))
                        End If
                    End If
                    Return
                End If

                ' The glyph is always painted black, whatever the button state.
                imageIcon.PaintIcon(g, Bounds, offset, faceString, Color.Black)
                Return
            End If

            Dim colorLight As Color = SystemColors.ControlLightLight
            Dim colorDark As Color = SystemColors.ControlDarkDark
            Dim colorButtonFace As Color = BEStyle.ButtonEditInfo.BackColor
            Dim brush As Brush = New SolidBrush(colorButtonFace)

            ' The back color is filled only when ForceBackColor is set and the button is enabled.
            ' Otherwise only the frame from DrawButton shows.
            If BEStyle.ButtonEditInfo.ForceBackColor Then
                If Not isDisabled Then
                    If drawPushed Then
                        ' When pushed, the fill moves one pixel right and down, and the frame
                        ' starts one pixel up and left.
                        g.FillRectangle(brush, New Rectangle(Bounds.X + 1, Bounds.Y + 1, Bounds.Width, Bounds.Height))
                        GridUtil.Draw3dFrame(g, outerRect.Left - 1, outerRect.Top - 1, outerRect.Right, outerRect.Bottom, 1, colorLight, colorDark)
                    Else
                        g.FillRectangle(brush, Bounds)
                        ' This compares the whole state value. Flat alone gets a thin border,
                        ' while Normal (hovering) gets a 3D frame.
                        If buttonState <> ButtonState.Flat Then
                            GridUtil.Draw3dFrame(g, outerRect.Left, outerRect.Top, outerRect.Right - 1, outerRect.Bottom - 1, 1, colorLight, colorDark)
                        Else
                            ControlPaint.DrawBorder(g, Bounds, SystemColors.ControlDark, ButtonBorderStyle.Solid)
                        End If
                    End If
                End If
            End If
            brush.Dispose()

            Dim buttonText As String = BEStyle.ButtonEditInfo.Text
            ' With no text, the face ends after the back color.
            If buttonText Is Nothing Then
                Return
            End If
            If buttonText.Length <= 0 Then
                Return
            End If

            Dim symbolFont As Font = style.GdipFont

            Dim isRightToLeft As Boolean = False
            ' Right-to-left applies when the grid inherits the setting and resolves to
            ' right-to-left, or when the cell style asks for it.
            If Grid.RightToLeft = System.Windows.Forms.RightToLeft.Inherit AndAlso Grid.IsRightToLeft() Then
                isRightToLeft = True
            ElseIf style.RightToLeft = System.Windows.Forms.RightToLeft.Yes Then
                isRightToLeft = True
            End If

            ' When the grid prints in black-and-white mode, the text is black instead of the
            ' configured text color.
            Dim textColor As Color = If(Grid.PrintingMode AndAlso Grid.Model.Properties.BlackWhite, Color.Black, BEStyle.ButtonEditInfo.TextColor)

            If isDisabled Then
                ' Disabled text uses the system disabled look inside the inset rectangle.
                DrawText(g, BEStyle.ButtonEditInfo.Text, symbolFont, buttonRect, style, textColor, True, isRightToLeft)
            ElseIf drawPushed Then
                DrawText(g, BEStyle.ButtonEditInfo.Text, symbolFont, buttonRect, style, textColor, False, isRightToLeft)
            ElseIf buttonState = ButtonState.Flat Then
                DrawText(g, BEStyle.ButtonEditInfo.Text, symbolFont, buttonRect, style, textColor, False, isRightToLeft)
            Else
                ' A raised, unpushed button draws its text one pixel right and down of the inset
                ' rectangle.
                DrawText(g, BEStyle.ButtonEditInfo.Text, symbolFont, New Rectangle(buttonRect.Left + 1, buttonRect.Top + 1, buttonRect.Width, buttonRect.Height), style, textColor, False, isRightToLeft)
            End If
        End Sub

        ''' <summary>
        ''' Draws the button text with the alignment of the button edit style.
        ''' </summary>
        Public Shared Sub DrawText(ByVal g As Graphics, ByVal displayText As String, ByVal font As Font, ByVal textRectangle As Rectangle, ByVal style As GridStyleInfo, ByVal textColor As Color, ByVal drawDisabled As Boolean, ByVal isRightToLeft As Boolean)
            Dim BEStyle As New ButtonEditStyleProperties(style)
            Dim textBrush As Brush = New SolidBrush(textColor)
            Dim format As New StringFormat()

            ' Here the text alignment comes from the button edit info, not from the cell style.
            format.LineAlignment = GridUtil.ConvertToStringAlignment(BEStyle.ButtonEditInfo.VerticalAlignment)
            format.Alignment = GridUtil.ConvertToStringAlignment(BEStyle.ButtonEditInfo.HorizontalAlignment)
            If isRightToLeft Then
                format.FormatFlags = format.FormatFlags Or StringFormatFlags.DirectionRightToLeft
            End If
            format.HotkeyPrefix = style.HotkeyPrefix
            format.Trimming = style.Trimming
            ' Tab stops fall every 50 units, starting at the left edge.
            format.SetTabStops(0.0F, New Single() {50.0F})

            If Not style.WrapText Then
                format.FormatFlags = format.FormatFlags Or StringFormatFlags.NoWrap
            End If

            Dim orientation As Integer = style.ReadOnlyFont.Orientation
            ' A nonzero font orientation draws the text rotated by that many degrees.
            If orientation <> 0 Then
                RotatePaint.DrawRotatedString(g, displayText, font, textBrush, textRectangle, format, orientation)
            Else
                ' right aligned text is measured and drawn left aligned
                If format.Alignment = StringAlignment.Far Then
                    ' With this grid workaround and default text rendering, right-aligned text is
                    ' measured and then drawn near-aligned in a rectangle that ends at the right
                    ' edge. For example, a rectangle spanning 20 to 100 with text 30 wide gives a
                    ' rectangle from 70, 30 wide. The width is capped at the rectangle width.
                    If GridControlBase.UseGdiPlusRightAlignedTextWorkaround AndAlso g.TextRenderingHint = TextRenderingHint.SystemDefault Then
                        Dim textWidth As Integer = GetTextWidth(g, displayText, font)
                        textWidth = Math.Min(textWidth, textRectangle.Width)
                        textRectangle = New Rectangle(textRectangle.Right - textWidth, textRectangle.Y, textWidth, textRectangle.Height)
                        format.Alignment = StringAlignment.Near
                        format.Trimming = StringTrimming.None
                        format.FormatFlags = StringFormatFlags.NoWrap
                    End If
                End If

                If drawDisabled Then
                    ControlPaint.DrawStringDisabled(g, displayText, font, textColor, textRectangle, format)
                Else
                    g.DrawString(displayText, font, textBrush, textRectangle, format)
                End If
            End If

            textBrush.Dispose()
            format.Dispose()
        End Sub

        Friend Shared Function GetTextWidth(ByVal g As Graphics, ByVal text As String, ByVal font As Font) As Integer
            Dim format As New StringFormat()
            ' Measurement lays the text out in a 1000 by 1000 box, so the result reflects at most
            ' that width.
            Dim layoutRect As New RectangleF(0.0F, 0.0F, 1000.0F, 1000.0F)
            Dim ranges As CharacterRange() = New CharacterRange() {New CharacterRange(0, text.Length)}
            Dim regions As Region()
            format.SetMeasurableCharacterRanges(ranges)
            regions = g.MeasureCharacterRanges(text, font, layoutRect, format)
            layoutRect = regions(0).GetBounds(g)
            For Each oRegion As Region In regions
                oRegion.Dispose()
            Next
            format.Dispose()
            ' One pixel is added to the right edge and the sum is rounded to an integer. For
            ' example, a right edge of 41.3 gives 42.
            Return CInt(layoutRect.Right + 1.0F)
        End Function

#End Region
    End Class

#End Region
End Namespace
