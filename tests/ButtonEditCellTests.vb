Imports Syncfusion.Windows.Forms.Grid
Imports wizDeepClickEditor.ButtonEditCell

' The ButtonEditCell (model, style properties, renderer, button) on a grid cell.
Public Class ButtonEditCellTests

    ''' <summary>
    ''' Exposes the protected OnMouseDown, so a test can press the left button at a point in grid
    ''' coordinates.
    ''' </summary>
    Private Class TestGrid
        Inherits GridControl
        Public Sub Press(ByVal pt As Point)
            OnMouseDown(New MouseEventArgs(MouseButtons.Left, 1, pt.X, pt.Y, 0))
        End Sub
    End Class

    ' Cell (1,1) is a ButtonEditCell at (30,22)-(90,44) in the grid; its button sits at (70,23).
    Private ReadOnly grid As New TestGrid With {.RowCount = 1, .ColCount = 1, .DefaultRowHeight = 22}
    ''' <summary>
    ''' Registered under "ButtonEditCell" in the constructor. xUnit builds a new instance for each
    ''' test, so every test starts from a fresh grid and a fresh model.
    ''' </summary>
    Private ReadOnly model As ButtonEditCellModel

    Public Sub New()
        grid.ColWidthEntries.AddRange({New GridColWidth(0, 30), New GridColWidth(1, 60)})
        model = New ButtonEditCellModel(grid.Model)
        ' The model is added before the cell's CellType names it, so the cell type refers to a
        ' model that is already registered.
        grid.CellModels.Add("ButtonEditCell", model)
        grid(1, 1).CellType = "ButtonEditCell"
    End Sub

    ''' <summary>
    ''' Each read wraps grid(1, 1) again. The tests rely on values set through one read reaching the
    ''' renderer when Paint later reads the same cell.
    ''' </summary>
    Private ReadOnly Property Info As ButtonEditInfo
        Get
            Return New ButtonEditStyleProperties(grid(1, 1)).ButtonEditInfo
        End Get
    End Property

    ' Draws cell (1,1) on a white 60x22 bitmap: the button lies at (40,1)-(60,21).
    Private Function Paint() As Bitmap
        Dim bmp As New Bitmap(60, 22)
        Using g = Graphics.FromImage(bmp)
            g.Clear(Color.White)
            ' The cell is drawn at the bitmap origin, so the bitmap's pixel coordinates are
            ' relative to the cell, not to the grid.
            model.GetRenderer().Draw(g, New Rectangle(0, 0, 60, 22), 1, 1, grid(1, 1))
        End Using
        Return bmp
    End Function

    Private Shared Function IsColor(ByVal bmp As Bitmap, ByVal x As Integer, ByVal y As Integer, ByVal c As Color) As Boolean
        ' ToArgb compares the packed channel values. Color.Red and a pixel read back with the same
        ' channels are therefore equal, which Color equality would not guarantee.
        Return bmp.GetPixel(x, y).ToArgb() = c.ToArgb()
    End Function

    ''' <summary>
    ''' The button goes left when exactly one of isLeft and RightToLeft is set. In a 100-wide cell
    ''' the 20x20 button then sits at x 0 and the text starts at 20. Otherwise the button sits at x
    ''' 80 and the text at 0. The text width stays 80 in both cases.
    ''' </summary>
    <Theory>
    <InlineData(False, False, 80, 0)>
    <InlineData(True, False, 0, 20)>
    <InlineData(False, True, 0, 20)>
    <InlineData(True, True, 80, 0)>
    Public Sub Layout_ButtonLeftOrRight(ByVal isLeft As Boolean, ByVal rightToLeft As Boolean, ByVal buttonX As Integer, ByVal textX As Integer)
        Info.IsLeft = isLeft
        If rightToLeft Then grid(1, 1).RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Dim renderer = model.GetRenderer()

        Dim textArea = renderer.PerformLayout(1, 1, grid(1, 1), New Rectangle(0, 0, 100, 22))

        ' Single also checks that the renderer holds exactly one button after layout.
        Assert.IsType(Of ButtonEditCellButton)(renderer.Buttons.Single())
        Assert.Equal(New Rectangle(buttonX, 1, 20, 20), renderer.Buttons(0).Bounds)
        Assert.Equal(New Rectangle(textX, 0, 80, 22), textArea)
    End Sub

    ' The forced back colour fills only a plain (None) enabled button; glyph types draw no back.
    <Theory>
    <InlineData(ButtonType.None, True, True)>
    <InlineData(ButtonType.Browse, True, False)>
    <InlineData(ButtonType.None, False, False)>
    Public Sub Face_BackColour(ByVal type As ButtonType, ByVal enabled As Boolean, ByVal filled As Boolean)
        Info.ButtonEditType = type
        Info.Enabled = enabled
        Info.ForceBackColor = True
        Info.BackColor = Color.Red

        ' (50,11) lies near the middle of the 20x20 button, whose area spans x 40 to 60.
        Assert.Equal(filled, IsColor(Paint(), 50, 11, Color.Red))
    End Sub

    <Fact>
    Public Sub Face_TextInTextColour()
        Info.Text = "WWW"
        Info.TextColor = Color.Blue

        Dim bmp = Paint()

        ' Scans the whole button area for any strongly blue pixel, because antialiased text gives
        ' no single pixel in exactly Color.Blue.
        Assert.Contains(Enumerable.Range(40, 20).SelectMany(Function(x) Enumerable.Range(1, 20).Select(Function(y) bmp.GetPixel(x, y))), Function(p) p.B > 200 AndAlso p.R < 100)
    End Sub

    ' A mouse press on the button draws it pushed: the back moves one pixel right and down, over
    ' the spot of the flat border; a disabled button keeps no back colour even when pushed.
    <Theory>
    <InlineData(False, True, False)>
    <InlineData(True, True, True)>
    <InlineData(True, False, False)>
    Public Sub Face_Pushed(ByVal pressed As Boolean, ByVal enabled As Boolean, ByVal red As Boolean)
        Info.Enabled = enabled
        Info.ForceBackColor = True
        Info.BackColor = Color.Red
        ' (80,33) in the grid is the middle of the button, whose area spans (70,23) to (90,43).
        If pressed Then grid.Press(New Point(80, 33))

        ' (59,20) is the bottom-right pixel of the button area. The test expects red there only
        ' when the pushed back, shifted one pixel right and down, reaches it.
        Assert.Equal(red, IsColor(Paint(), 59, 20, Color.Red))
    End Sub

    ' The image is drawn at 2 pixels in, or 1 when pushed.
    <Theory>
    <InlineData(False)>
    <InlineData(True)>
    Public Sub Face_Image(ByVal pressed As Boolean)
        Dim img As New Bitmap(16, 16)
        Using g = Graphics.FromImage(img)
            g.Clear(Color.Lime)
        End Using
        Info.ButtonEditType = ButtonType.Image
        Info.Image = img
        If pressed Then grid.Press(New Point(80, 33))

        Dim bmp = Paint()

        Assert.True(IsColor(bmp, 50, 11, Color.Lime))
        ' Unpushed, the image starts at 40+2 = 42 across and 1+1 = 2 down, so (41,2) stays white.
        ' Pushed, it starts at 40+1 = 41 across and 1+1 = 2 down, so (41,2) becomes lime.
        Assert.Equal(pressed, IsColor(bmp, 41, 2, Color.Lime))
    End Sub

    <Fact>
    Public Sub DrawButtonFace_HandledByListener()
        Info.ForceBackColor = True
        Info.BackColor = Color.Red
        Dim seen As GridDrawButtonFaceEventArgs = Nothing
        AddHandler model.DrawButtonFace, Sub(sender, e)
                                             e.Graphics.FillRectangle(Brushes.Lime, e.Button.Bounds)
                                             e.Handled = True
                                             seen = e
                                         End Sub

        Dim bmp = Paint()

        ' seen stays Nothing if the listener never runs, and this line then throws. The colour
        ' check below expects no red back over the listener's lime once Handled is set.
        Assert.Equal({1, 1}, {seen.RowIndex, seen.ColIndex})
        Assert.True(IsColor(bmp, 50, 11, Color.Lime))
    End Sub
End Class
