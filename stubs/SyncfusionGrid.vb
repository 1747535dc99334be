' Stand-in for the Syncfusion Essential Grid (Syncfusion.Windows.Forms.Grid, a paid library): a plain
' grid that keeps one style per cell, paints header and cell texts, lays out and draws cells of a
' registered cell model through its renderer and buttons, raises CellClick and CellButtonClicked,
' keeps the current cell, edits a clicked cell's text in place, inserts and removes rows and reports selected rows. Designer-only
' types and properties only hold their values.
Imports System.ComponentModel
Imports System.Drawing.Text
Imports Syncfusion.Drawing

Namespace Syncfusion.Windows.Forms.Grid

    Public Enum GridHorizontalAlignment
        Left
        Center
        Right
    End Enum

    Public Enum GridVerticalAlignment
        Top
        Middle
        Bottom
    End Enum

    Public Enum GridBorderStyle
        None
        Solid
    End Enum

    <Flags()> Public Enum GridSelectionFlags
        None = 0
        Row = 1
        Multiple = 2
        AlphaBlend = 4
    End Enum

    <Flags()> Public Enum GridControllerOptions
        None = 0
        ClickCells = 1
        OleDataSource = 2
        ResizeCells = 4
        DragColumnHeader = 8
    End Enum

    Public Enum GridSerializeCellsBehavior
        None
        SerializeAsRangeStylesIntoCode
        SerializeIntoCode
    End Enum

    Public Class GridBorder
        Public ReadOnly Style As GridBorderStyle
        Public Sub New(ByVal style As GridBorderStyle)
            Me.Style = style
        End Sub
    End Class

    Public Class GridBordersInfo
        Public Property Top As GridBorder
        Public Property Bottom As GridBorder
        Public Property Left As GridBorder
        Public Property Right As GridBorder
    End Class

    Public Class GridFontInfo
        Public Property Facename As String
        Public Property Bold As Boolean
        Public Property Italic As Boolean
        Public Property Underline As Boolean
        Public Property Strikeout As Boolean
        Public Property Size As Single = 8.25F
        Public Property Unit As GraphicsUnit = GraphicsUnit.Point
        Public Property Orientation As Integer
    End Class

    Public Class GridStyleInfoIdentity
        Public Property RowIndex As Integer
        Public Property ColIndex As Integer
    End Class

    ''' <summary>The style (value and look) of one cell.</summary>
    Public Class GridStyleInfo
        Public Property Text As String = ""
        Public Property Tag As Object
        Public Property CellType As String = "TextBox"
        ''' <summary>
        ''' Only held: no tooltip is shown for it here, while Syncfusion shows a cell's tip text
        ''' when the mouse rests on the cell.
        ''' </summary>
        Public Property CellTipText As String = ""
        Public Property Enabled As Boolean = True
        Public Property ChoiceList As System.Collections.Specialized.StringCollection
        Public Property BaseStyle As String
        Public Property HorizontalAlignment As GridHorizontalAlignment = GridHorizontalAlignment.Left
        Public Property VerticalAlignment As GridVerticalAlignment = GridVerticalAlignment.Middle
        Public Property Interior As BrushInfo
        Public Property RightToLeft As RightToLeft = RightToLeft.Inherit
        Public Property HotkeyPrefix As HotkeyPrefix = HotkeyPrefix.None
        Public Property Trimming As StringTrimming = StringTrimming.None
        Public Property WrapText As Boolean = True
        Public ReadOnly Property Font As New GridFontInfo
        Public ReadOnly Property Borders As New GridBordersInfo
        Public ReadOnly Property CellIdentity As New GridStyleInfoIdentity
        ''' <summary>Values that custom cell types keep in the cell's style, by name.</summary>
        Public ReadOnly Property CustomProperties As New Dictionary(Of String, Object)

        Public ReadOnly Property ReadOnlyFont As GridFontInfo
            Get
                Return Font
            End Get
        End Property

        Public ReadOnly Property GdipFont As Font
            Get
                Dim fs As FontStyle = FontStyle.Regular
                If Font.Bold Then fs = fs Or FontStyle.Bold
                If Font.Italic Then fs = fs Or FontStyle.Italic
                If Font.Underline Then fs = fs Or FontStyle.Underline
                If Font.Strikeout Then fs = fs Or FontStyle.Strikeout
                Return New Font(If(Font.Facename, SystemFonts.DefaultFont.Name), Font.Size, fs, Font.Unit)
            End Get
        End Property
    End Class

    Public Class GridBaseStyle
        Public Property Name As String
        Public ReadOnly Property StyleInfo As New GridStyleInfo
    End Class

    Public Class GridRangeInfo
        Public Property Top As Integer
        Public Property Bottom As Integer
        Public Property Left As Integer
        Public Property Right As Integer

        Public Shared Function Table() As GridRangeInfo
            Return New GridRangeInfo With {.Top = -1, .Bottom = -1, .Left = -1, .Right = -1}
        End Function

        Public Shared Function Cell(ByVal row As Integer, ByVal col As Integer) As GridRangeInfo
            Return New GridRangeInfo With {.Top = row, .Bottom = row, .Left = col, .Right = col}
        End Function
    End Class

    Public Class GridRangeStyle
        Public Property Range As GridRangeInfo
        Public ReadOnly Property StyleInfo As New GridStyleInfo
    End Class

    Public Class GridColWidth
        Public ReadOnly Index, Width As Integer
        Public Sub New(ByVal index As Integer, ByVal width As Integer)
            Me.Index = index
            Me.Width = width
        End Sub
    End Class

    Public Class GridRowHeight
        Public ReadOnly Index, Height As Integer
        Public Sub New(ByVal index As Integer, ByVal height As Integer)
            Me.Index = index
            Me.Height = height
        End Sub
    End Class

    Public Class GridCellClickEventArgs
        Inherits EventArgs
        Public ReadOnly RowIndex, ColIndex As Integer
        Public Sub New(ByVal rowIndex As Integer, ByVal colIndex As Integer)
            Me.RowIndex = rowIndex
            Me.ColIndex = colIndex
        End Sub
    End Class

    Public Class GridCellButtonClickedEventArgs
        Inherits EventArgs
        Public ReadOnly RowIndex, ColIndex As Integer
        Public ReadOnly Button As GridCellButton
        Public Sub New(ByVal rowIndex As Integer, ByVal colIndex As Integer, ByVal button As GridCellButton)
            Me.RowIndex = rowIndex
            Me.ColIndex = colIndex
            Me.Button = button
        End Sub
    End Class

    Public Class GridDrawButtonFaceEventArgs
        Inherits HandledEventArgs
        Public ReadOnly Button As GridCellButton
        Public ReadOnly Graphics As Graphics
        Public ReadOnly Style As GridStyleInfo
        Public ReadOnly RowIndex, ColIndex As Integer
        Public Sub New(ByVal button As GridCellButton, ByVal g As Graphics, ByVal style As GridStyleInfo, ByVal rowIndex As Integer, ByVal colIndex As Integer)
            Me.Button = button
            Graphics = g
            Me.Style = style
            Me.RowIndex = rowIndex
            Me.ColIndex = colIndex
        End Sub
    End Class

    Public Class GridProperties
        Public Property BlackWhite As Boolean
    End Class

    ''' <summary>Row insert and remove; the cell styles below move with their rows.</summary>
    Public Class GridModelRowOperations
        Private ReadOnly grid As GridControlBase
        Friend Sub New(ByVal grid As GridControlBase)
            Me.grid = grid
        End Sub

        Public Sub InsertRange(ByVal rowIndex As Integer, ByVal count As Integer)
            For i As Integer = 1 To count
                grid.cells.Insert(Math.Min(rowIndex, grid.cells.Count), New Dictionary(Of Integer, GridStyleInfo))
            Next
            grid.RowsChanged()
        End Sub

        Public Sub RemoveRange(ByVal fromRow As Integer, ByVal toRow As Integer)
            grid.cells.RemoveRange(fromRow, toRow - fromRow + 1)
            grid.RowsChanged()
        End Sub
    End Class

    Public Class GridModel
        Friend ReadOnly Grid As GridControlBase
        Public ReadOnly Property Properties As New GridProperties
        Friend Sub New(ByVal grid As GridControlBase)
            Me.Grid = grid
        End Sub
        Public ReadOnly Property Rows As GridModelRowOperations
            Get
                Return Grid.Rows
            End Get
        End Property
    End Class

    Public Class GridCurrentCell
        Private ReadOnly grid As GridControlBase
        Public Property RowIndex As Integer = -1
        Public Property ColIndex As Integer = -1
        Friend Sub New(ByVal grid As GridControlBase)
            Me.grid = grid
        End Sub
        Public Sub Refresh()
            grid.Invalidate()
        End Sub
    End Class

    Public Class GridModelSelections
        Friend ReadOnly SelectedRows As New SortedSet(Of Integer)

        ''' <summary>Ranges of consecutive selected rows, bottom range first (removing them in this
        ''' order leaves the ranges still to come in place).</summary>
        Public Function GetSelectedRows(ByVal bConsiderCurrentCell As Boolean, ByVal considerCurrentCellOnlyIfRangeIsEmpty As Boolean) As List(Of GridRangeInfo)
            ' Both arguments are ignored here, so the current cell's row is never reported when no
            ' row is selected, as Syncfusion can report it when bConsiderCurrentCell is true.
            Dim ranges As New List(Of GridRangeInfo)
            For Each r As Integer In SelectedRows
                If ranges.Count > 0 AndAlso ranges(0).Bottom = r - 1 Then
                    ranges(0).Bottom = r
                Else
                    ranges.Insert(0, New GridRangeInfo With {.Top = r, .Bottom = r, .Left = 0, .Right = -1})
                End If
            Next
            Return ranges
        End Function
    End Class

    Public MustInherit Class GridCellModelBase
        Public ReadOnly Model As GridModel
        Private renderer As GridCellRendererBase

        Protected Sub New(ByVal grid As GridModel)
            Model = grid
        End Sub

        Public MustOverride Function CreateRenderer(ByVal control As GridControlBase) As GridCellRendererBase

        ''' <summary>The one renderer of this model for its grid.</summary>
        Public Function GetRenderer() As GridCellRendererBase
            If renderer Is Nothing Then renderer = CreateRenderer(Model.Grid)
            Return renderer
        End Function
    End Class

    Public Class GridTextBoxCellModel
        Inherits GridCellModelBase
        Public Sub New(ByVal grid As GridModel)
            MyBase.New(grid)
        End Sub
        Public Overrides Function CreateRenderer(ByVal control As GridControlBase) As GridCellRendererBase
            Return New GridTextBoxCellRenderer(control, Me)
        End Function
    End Class

    Public MustInherit Class GridCellRendererBase
        Public ReadOnly Grid As GridControlBase
        Public ReadOnly Model As GridCellModelBase
        Public ReadOnly Buttons As New List(Of GridCellButton)

        Protected Sub New(ByVal grid As GridControlBase, ByVal cellModel As GridCellModelBase)
            Me.Grid = grid
            Model = cellModel
        End Sub

        Protected Sub AddButton(ByVal button As GridCellButton)
            Buttons.Add(button)
        End Sub

        ''' <summary>Places the buttons (buttonsBounds) and returns the text area.</summary>
        Protected Overridable Function OnLayout(ByVal rowIndex As Integer, ByVal colIndex As Integer, ByVal style As GridStyleInfo, ByVal innerBounds As Rectangle, ByVal buttonsBounds() As Rectangle) As Rectangle
            Return innerBounds
        End Function

        ''' <summary>Lays the cell out in bounds: sets each button's Bounds, returns the text area.</summary>
        Public Function PerformLayout(ByVal rowIndex As Integer, ByVal colIndex As Integer, ByVal style As GridStyleInfo, ByVal bounds As Rectangle) As Rectangle
            Dim buttonsBounds(Buttons.Count - 1) As Rectangle
            Dim inner As Rectangle = OnLayout(rowIndex, colIndex, style, bounds, buttonsBounds)
            For i As Integer = 0 To Buttons.Count - 1
                Buttons(i).Bounds = buttonsBounds(i)
            Next
            Return inner
        End Function

        Public Overridable Sub Draw(ByVal g As Graphics, ByVal bounds As Rectangle, ByVal rowIndex As Integer, ByVal colIndex As Integer, ByVal style As GridStyleInfo)
            Dim inner As Rectangle = PerformLayout(rowIndex, colIndex, style, bounds)
            Grid.PaintText(g, inner, style)
            Dim active As Boolean = Grid.CurrentCell.RowIndex = rowIndex AndAlso Grid.CurrentCell.ColIndex = colIndex
            For Each b As GridCellButton In Buttons
                b.Draw(g, rowIndex, colIndex, active, style)
            Next
        End Sub
    End Class

    Public Class GridTextBoxCellRenderer
        Inherits GridCellRendererBase
        Public Sub New(ByVal grid As GridControlBase, ByVal cellModel As GridCellModelBase)
            MyBase.New(grid, cellModel)
        End Sub
    End Class

    Public Class GridCellButton
        Public ReadOnly Owner As GridCellRendererBase
        Public Property Bounds As Rectangle

        Public Sub New(ByVal control As GridCellRendererBase)
            Owner = control
        End Sub

        Public ReadOnly Property Grid As GridControlBase
            Get
                Return Owner.Grid
            End Get
        End Property

        Protected Function IsHovering(ByVal rowIndex As Integer, ByVal colIndex As Integer) As Boolean
            Return Grid.hoverButton Is Me AndAlso Grid.hoverCell = New Point(colIndex, rowIndex)
        End Function

        Protected Function IsMouseDown(ByVal rowIndex As Integer, ByVal colIndex As Integer) As Boolean
            Return Grid.pressedButton Is Me AndAlso Grid.pressedCell = New Point(colIndex, rowIndex)
        End Function

        Protected Sub DrawButton(ByVal g As Graphics, ByVal rect As Rectangle, ByVal buttonState As ButtonState, ByVal style As GridStyleInfo)
            ControlPaint.DrawButton(g, rect, buttonState)
        End Sub

        Public Overridable Sub Draw(ByVal g As Graphics, ByVal rowIndex As Integer, ByVal colIndex As Integer, ByVal bActive As Boolean, ByVal style As GridStyleInfo)
            ' Always drawn in the normal state here, whatever bActive or the hover and pressed
            ' state hold, whereas Syncfusion draws a cell button pushed while the mouse is held
            ' down on it.
            DrawButton(g, Bounds, ButtonState.Normal, style)
        End Sub
    End Class

    Public Class GridIconPaint
        ''' <summary>
        ''' Both arguments are ignored and no images are loaded here; Syncfusion's GridIconPaint
        ''' takes its icon bitmaps from the assembly's resources under that path, and PaintIcon in
        ''' this stub writes the icon name as text instead.
        ''' </summary>
        Public Sub New(ByVal resourcePath As String, ByVal assembly As System.Reflection.Assembly)
        End Sub

        ''' <summary>Paints the named glyph (its text) centred in bounds, moved by offset.</summary>
        Public Sub PaintIcon(ByVal g As Graphics, ByVal bounds As Rectangle, ByVal offset As Point, ByVal iconName As String, ByVal color As Color)
            bounds.Offset(offset)
            Using b As New SolidBrush(color), f As New StringFormat With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center}
                g.DrawString(iconName, SystemFonts.DefaultFont, b, bounds, f)
            End Using
        End Sub
    End Class

    Public NotInheritable Class GridUtil
        Public Shared Function CenterInRect(ByVal rect As Rectangle, ByVal size As Size) As Rectangle
            Return New Rectangle(rect.X + (rect.Width - size.Width) \ 2, rect.Y + (rect.Height - size.Height) \ 2, size.Width, size.Height)
        End Function

        Public Shared Sub Draw3dFrame(ByVal g As Graphics, ByVal left As Integer, ByVal top As Integer, ByVal right As Integer, ByVal bottom As Integer, ByVal width As Integer, ByVal colorLight As Color, ByVal colorDark As Color)
            Using light As New Pen(colorLight, width), dark As New Pen(colorDark, width)
                g.DrawLine(light, left, top, right, top)
                g.DrawLine(light, left, top, left, bottom)
                g.DrawLine(dark, left, bottom, right, bottom)
                g.DrawLine(dark, right, top, right, bottom)
            End Using
        End Sub

        Public Shared Function ConvertToStringAlignment(ByVal align As GridHorizontalAlignment) As StringAlignment
            Return CType(align, StringAlignment)
        End Function

        Public Shared Function ConvertToStringAlignment(ByVal align As GridVerticalAlignment) As StringAlignment
            Return CType(align, StringAlignment)
        End Function
    End Class

    Public NotInheritable Class RotatePaint
        Public Shared Sub DrawRotatedString(ByVal g As Graphics, ByVal text As String, ByVal font As Font, ByVal brush As Brush, ByVal rect As Rectangle, ByVal format As StringFormat, ByVal angle As Single)
            Dim state = g.Save()
            g.TranslateTransform(rect.X + rect.Width / 2.0F, rect.Y + rect.Height / 2.0F)
            g.RotateTransform(-angle)
            g.DrawString(text, font, brush, New RectangleF(-rect.Width / 2.0F, -rect.Height / 2.0F, rect.Width, rect.Height), format)
            g.Restore(state)
        End Sub
    End Class

    Public Class GridControlBase
        Inherits Control
        Implements ISupportInitialize

        Public Shared Property UseGdiPlusRightAlignedTextWorkaround As Boolean = True

        Friend ReadOnly cells As New List(Of Dictionary(Of Integer, GridStyleInfo)) From {New Dictionary(Of Integer, GridStyleInfo)}
        Private _colCount As Integer
        Friend hoverCell, pressedCell As Point
        Friend hoverButton, pressedButton As GridCellButton
        Private downCell As Point
        Private editor As Control
        Private editCell As Point

        Public ReadOnly Property Model As GridModel
        Public ReadOnly Property Rows As GridModelRowOperations
        Public ReadOnly Property CurrentCell As GridCurrentCell
        Public ReadOnly Property Selections As New GridModelSelections
        Public ReadOnly Property CellModels As New Dictionary(Of String, GridCellModelBase)
        Public ReadOnly Property ColWidthEntries As New List(Of GridColWidth)
        Public ReadOnly Property RowHeightEntries As New List(Of GridRowHeight)
        Public ReadOnly Property BaseStylesMap As New List(Of GridBaseStyle)
        Public ReadOnly Property RangeStyles As New List(Of GridRangeStyle)
        Public Property DefaultRowHeight As Integer = 17
        Public Property DefaultColWidth As Integer = 64
        Public Property PrintingMode As Boolean
        Public Property AllowSelection As GridSelectionFlags
        Public Property BorderStyle As BorderStyle
        Public Property ControllerOptions As GridControllerOptions
        Public Property GridVisualStyles As Syncfusion.Windows.Forms.GridVisualStyles
        Public Property IsSpreadsheetFillSeries As Boolean
        Public Property NumberedColHeaders As Boolean
        Public Property SerializeCellsBehavior As GridSerializeCellsBehavior
        Public Property SmartSizeBox As Boolean
        Public Property SpreadsheetLikeSelection As Boolean
        Public Property ThemesEnabled As Boolean

        Public Event CellClick As EventHandler(Of GridCellClickEventArgs)
        Public Event CellButtonClicked As EventHandler(Of GridCellButtonClickedEventArgs)

        Public Sub New()
            Model = New GridModel(Me)
            Rows = New GridModelRowOperations(Me)
            CurrentCell = New GridCurrentCell(Me)
            DoubleBuffered = True
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        Public Property RowCount As Integer
            Get
                Return cells.Count - 1
            End Get
            Set(ByVal value As Integer)
                If value < RowCount Then cells.RemoveRange(value + 1, RowCount - value)
                While cells.Count <= value
                    cells.Add(New Dictionary(Of Integer, GridStyleInfo))
                End While
                RowsChanged()
            End Set
        End Property

        Public Property ColCount As Integer
            Get
                Return _colCount
            End Get
            Set(ByVal value As Integer)
                _colCount = value
                Invalidate()
            End Set
        End Property

        ''' <summary>The style of a cell; row 0 and column 0 are the headers.</summary>
        Default Public ReadOnly Property Item(ByVal rowIndex As Integer, ByVal colIndex As Integer) As GridStyleInfo
            Get
                Dim style As GridStyleInfo = Nothing
                If Not cells(rowIndex).TryGetValue(colIndex, style) Then
                    style = New GridStyleInfo
                    cells(rowIndex)(colIndex) = style
                End If
                style.CellIdentity.RowIndex = rowIndex
                style.CellIdentity.ColIndex = colIndex
                Return style
            End Get
        End Property

        Public Function IsRightToLeft() As Boolean
            Return RightToLeft = RightToLeft.Yes
        End Function

        Friend Sub RowsChanged()
            EndEdit()
            Selections.SelectedRows.Clear()
            Invalidate()
        End Sub

        Private Function ColWidth(ByVal col As Integer) As Integer
            Dim e = ColWidthEntries.FirstOrDefault(Function(w) w.Index = col)
            Return If(e Is Nothing, DefaultColWidth, e.Width)
        End Function

        Private Function RowHeight(ByVal row As Integer) As Integer
            Dim e = RowHeightEntries.FirstOrDefault(Function(h) h.Index = row)
            Return If(e Is Nothing, DefaultRowHeight, e.Height)
        End Function

        ''' <summary>
        ''' Cells are placed from the top-left corner with no scrolling, so rows or columns beyond
        ''' the control's size can be neither seen nor clicked, unlike Syncfusion's scrollable grid.
        ''' </summary>
        Private Function CellRect(ByVal row As Integer, ByVal col As Integer) As Rectangle
            Dim x As Integer = 0, y As Integer = 0
            For c As Integer = 0 To col - 1 : x += ColWidth(c) : Next
            For r As Integer = 0 To row - 1 : y += RowHeight(r) : Next
            Return New Rectangle(x, y, ColWidth(col), RowHeight(row))
        End Function

        ''' <summary>The cell under pt as (col, row), or (-1, -1).</summary>
        Private Function HitCell(ByVal pt As Point) As Point
            For r As Integer = 0 To RowCount
                For c As Integer = 0 To ColCount
                    If CellRect(r, c).Contains(pt) Then Return New Point(c, r)
                Next
            Next
            Return New Point(-1, -1)
        End Function

        ''' <summary>The button of the cell's model under pt, or Nothing.</summary>
        Private Function HitButton(ByVal cell As Point, ByVal pt As Point) As GridCellButton
            Dim m As GridCellModelBase = Nothing
            If cell.X < 1 OrElse cell.Y < 1 OrElse Not CellModels.TryGetValue(Item(cell.Y, cell.X).CellType, m) Then Return Nothing
            Dim renderer = m.GetRenderer()
            renderer.PerformLayout(cell.Y, cell.X, Item(cell.Y, cell.X), CellRect(cell.Y, cell.X))
            Return renderer.Buttons.FirstOrDefault(Function(b) b.Bounds.Contains(pt))
        End Function

        Friend Sub PaintText(ByVal g As Graphics, ByVal rect As Rectangle, ByVal style As GridStyleInfo, Optional ByVal text As String = Nothing)
            If text Is Nothing Then text = style.Text
            Using brush As New SolidBrush(ForeColor), font As Font = style.GdipFont, f As New StringFormat
                f.Alignment = GridUtil.ConvertToStringAlignment(style.HorizontalAlignment)
                f.LineAlignment = GridUtil.ConvertToStringAlignment(style.VerticalAlignment)
                ' Only the two alignments and WrapText reach the string format. The style's
                ' Trimming, HotkeyPrefix and RightToLeft are ignored here, though Syncfusion
                ' applies them when it draws cell text.
                If Not style.WrapText Then f.FormatFlags = StringFormatFlags.NoWrap
                rect.Inflate(-2, 0)
                g.DrawString(text, font, brush, rect, f)
            End Using
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            Dim g As Graphics = e.Graphics
            g.Clear(SystemColors.AppWorkspace)
            For r As Integer = 0 To RowCount
                For c As Integer = 0 To ColCount
                    Dim rect As Rectangle = CellRect(r, c)
                    Dim style As GridStyleInfo = Item(r, c)
                    Dim m As GridCellModelBase = Nothing
                    If r = 0 OrElse c = 0 Then
                        g.FillRectangle(SystemBrushes.Control, rect)
                        ' An empty row header shows its row number. An empty column header stays
                        ' blank whatever NumberedColHeaders holds, whereas Syncfusion labels
                        ' column headers with letters, or with numbers when that property is set.
                        PaintText(g, rect, style, If(c = 0 AndAlso r > 0 AndAlso style.Text = "", r.ToString(), Nothing))
                    Else
                        ' Every cell is filled with the window colour whatever its Interior holds,
                        ' whereas Syncfusion paints a cell's Interior as its background.
                        g.FillRectangle(SystemBrushes.Window, rect)
                        If CellModels.TryGetValue(style.CellType, m) Then
                            m.GetRenderer().Draw(g, rect, r, c, style)
                        Else
                            PaintText(g, rect, style)
                        End If
                    End If
                    If Selections.SelectedRows.Contains(r) Then
                        Using sel As New SolidBrush(Color.FromArgb(64, SystemColors.Highlight))
                            g.FillRectangle(sel, rect)
                        End Using
                    End If
                    ' Every cell gets the same dark outline and the style's Borders are never
                    ' drawn, unlike Syncfusion, which draws each cell's borders from its style.
                    g.DrawRectangle(SystemPens.ControlDark, rect.X, rect.Y, rect.Width - 1, rect.Height - 1)
                    If CurrentCell.RowIndex = r AndAlso CurrentCell.ColIndex = c Then
                        g.DrawRectangle(SystemPens.Highlight, rect.X, rect.Y, rect.Width - 2, rect.Height - 2)
                    End If
                Next
            Next
            MyBase.OnPaint(e)
        End Sub

        Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            downCell = HitCell(e.Location)
            If downCell.Y < 0 Then Return
            If downCell.X = 0 AndAlso downCell.Y > 0 Then
                If (ModifierKeys And Keys.Control) = 0 OrElse (AllowSelection And GridSelectionFlags.Multiple) = 0 Then Selections.SelectedRows.Clear()
                Selections.SelectedRows.Add(downCell.Y)
            Else
                Selections.SelectedRows.Clear()
            End If
            If downCell.X > 0 AndAlso downCell.Y > 0 Then
                CurrentCell.RowIndex = downCell.Y
                CurrentCell.ColIndex = downCell.X
            End If
            pressedButton = HitButton(downCell, e.Location)
            pressedCell = downCell
            Invalidate()
        End Sub

        Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
            MyBase.OnMouseUp(e)
            Dim cell As Point = HitCell(e.Location)
            Dim button As GridCellButton = pressedButton
            pressedButton = Nothing
            Invalidate()
            If cell.Y < 0 OrElse cell <> downCell Then Return
            RaiseEvent CellClick(Me, New GridCellClickEventArgs(cell.Y, cell.X))
            If button IsNot Nothing AndAlso button Is HitButton(cell, e.Location) Then
                RaiseEvent CellButtonClicked(Me, New GridCellButtonClickedEventArgs(cell.Y, cell.X, button))
            ElseIf button Is Nothing AndAlso cell.X > 0 AndAlso cell.Y > 0 AndAlso Item(cell.Y, cell.X).Enabled Then
                BeginEdit(cell)
            End If
        End Sub

        ''' <summary>
        ''' In-place editing: a text box over the clicked cell's text area, or a drop-down for a cell
        ''' with a choice list; leaving it (or Enter) puts its text back into the cell's style.
        ''' </summary>
        Private Sub BeginEdit(ByVal cell As Point)
            EndEdit()
            Dim style As GridStyleInfo = Item(cell.Y, cell.X)
            Dim rect As Rectangle = CellRect(cell.Y, cell.X)
            Dim m As GridCellModelBase = Nothing
            If CellModels.TryGetValue(style.CellType, m) Then rect = m.GetRenderer().PerformLayout(cell.Y, cell.X, style, rect)
            If style.ChoiceList IsNot Nothing Then
                Dim combo As New ComboBox()
                For Each choice As String In style.ChoiceList
                    combo.Items.Add(choice)
                Next
                editor = combo
            Else
                editor = New TextBox()
            End If
            editCell = cell
            editor.Text = style.Text
            editor.Bounds = rect
            AddHandler editor.Leave, Sub() EndEdit()
            AddHandler editor.KeyDown, Sub(sender As Object, k As KeyEventArgs) If k.KeyCode = Keys.Enter Then EndEdit()
            Controls.Add(editor)
            editor.Focus()
        End Sub

        Private Sub EndEdit()
            If editor Is Nothing Then Return
            Dim done As Control = editor
            editor = Nothing
            If editCell.Y <= RowCount Then Item(editCell.Y, editCell.X).Text = done.Text
            Controls.Remove(done)
            done.Dispose()
            Invalidate()
        End Sub

        Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
            MyBase.OnMouseMove(e)
            Dim cell As Point = HitCell(e.Location)
            Dim button As GridCellButton = HitButton(cell, e.Location)
            If button IsNot hoverButton OrElse cell <> hoverCell Then
                hoverButton = button
                hoverCell = cell
                Invalidate()
            End If
        End Sub

        Protected Overrides Sub OnMouseLeave(ByVal e As EventArgs)
            MyBase.OnMouseLeave(e)
            hoverButton = Nothing
            Invalidate()
        End Sub
    End Class

    Public Class GridControl
        Inherits GridControlBase
    End Class

End Namespace
