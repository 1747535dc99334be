' Stand-in for Syncfusion Essential Tools and Syncfusion drawing (paid libraries): ComboDropDown,
' which shows its PopupControl under itself when clicked and hides it on
' PopupContainer.HidePopup, the visual style enums and the drawing helpers the grid cells call.
' Designer-only types and properties only hold their values.
Imports System.ComponentModel

Namespace Syncfusion.Windows.Forms
    ''' <summary>
    ''' Imitates the Syncfusion combo drop-down, the visual style enums and the drawing helpers.
    ''' Clicking a ComboDropDown that has a PopupControl raises DropDown and then calls ShowPopup.
    ''' ShowPopup adds the popup to the outermost parent, adding each Location up the parent chain
    ''' to (0, Height) so that the popup lands just under the combo. A second click hides it with
    ''' Canceled. Only HidePopup with Done raises SelectionChangeCommitted, and setting PopupControl
    ''' keeps that control hidden until the popup is shown.
    ''' </summary>
    Public Enum PopupCloseType
        Done
        Canceled
    End Enum

    Public Enum VisualStyle
        [Default]
        Office2007
    End Enum

    Public Enum GridVisualStyles
        SystemTheme
        Office2007Blue
    End Enum
End Namespace

Namespace Syncfusion.Windows.Forms.Tools
    Public Class PopupControlContainer
        Private ReadOnly combo As ComboDropDown
        Friend Sub New(ByVal combo As ComboDropDown)
            Me.combo = combo
        End Sub

        ''' <summary>Moves the popup control onto the top-level control, just under the combo.</summary>
        Friend Sub ShowPopup()
            Dim popup As Control = combo.PopupControl
            Dim pt As New Point(0, combo.Height)
            Dim host As Control = combo
            While host.Parent IsNot Nothing
                pt.Offset(host.Location)
                host = host.Parent
            End While
            If popup.Parent IsNot host Then host.Controls.Add(popup)
            popup.Location = pt
            popup.Visible = True
            popup.BringToFront()
        End Sub

        Public ReadOnly Property IsShowing As Boolean
            Get
                Return combo.PopupControl IsNot Nothing AndAlso combo.PopupControl.Visible
            End Get
        End Property

        Public Sub HidePopup(ByVal closeType As Syncfusion.Windows.Forms.PopupCloseType)
            If Not IsShowing Then Return
            combo.PopupControl.Visible = False
            If closeType = Syncfusion.Windows.Forms.PopupCloseType.Done Then combo.OnSelectionChangeCommitted(EventArgs.Empty)
        End Sub
    End Class

    Public Class ComboDropDown
        Inherits Control
        Implements ISupportInitialize

        Private _popupControl As Control
        Public ReadOnly Property PopupContainer As PopupControlContainer
        Public Property BeforeTouchSize As Size
        Public Property DropDownStyle As ComboBoxStyle
        Public Property Style As Syncfusion.Windows.Forms.VisualStyle

        Public Event DropDown As EventHandler
        Public Event SelectionChangeCommitted As EventHandler

        Public Sub New()
            PopupContainer = New PopupControlContainer(Me)
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        ''' <summary>The control shown under the combo when it drops down; hidden until then.</summary>
        Public Property PopupControl As Control
            Get
                Return _popupControl
            End Get
            Set(ByVal value As Control)
                _popupControl = value
                If value IsNot Nothing Then value.Visible = False
            End Set
        End Property

        Friend Sub OnSelectionChangeCommitted(ByVal e As EventArgs)
            RaiseEvent SelectionChangeCommitted(Me, e)
        End Sub

        Protected Overrides Sub OnClick(ByVal e As EventArgs)
            MyBase.OnClick(e)
            If PopupControl Is Nothing Then Return
            If PopupContainer.IsShowing Then
                PopupContainer.HidePopup(Syncfusion.Windows.Forms.PopupCloseType.Canceled)
            Else
                RaiseEvent DropDown(Me, EventArgs.Empty)
                PopupContainer.ShowPopup()
            End If
        End Sub

        Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
            MyBase.OnTextChanged(e)
            Invalidate()
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            Dim arrow As New Rectangle(Width - 18, 1, 17, Height - 2)
            Using back As New SolidBrush(BackColor), fore As New SolidBrush(ForeColor), f As New StringFormat With {.LineAlignment = StringAlignment.Center, .FormatFlags = StringFormatFlags.NoWrap}
                e.Graphics.FillRectangle(back, ClientRectangle)
                e.Graphics.DrawString(Text, Font, fore, New RectangleF(2, 0, Width - 22, Height), f)
            End Using
            ControlPaint.DrawComboButton(e.Graphics, arrow, ButtonState.Normal)
            e.Graphics.DrawRectangle(SystemPens.ControlDark, 0, 0, Width - 1, Height - 1)
            MyBase.OnPaint(e)
        End Sub
    End Class
End Namespace

Namespace Syncfusion.Drawing
    Public Enum GradientStyle
        None
        Horizontal
        Vertical
    End Enum

    Public Class BrushInfo
        Public ReadOnly Style As GradientStyle
        Public ReadOnly BackColor, GradientColor As Color

        Public Sub New(ByVal color As Color)
            BackColor = color
        End Sub

        Public Sub New(ByVal style As GradientStyle, ByVal color1 As Color, ByVal color2 As Color)
            Me.Style = style
            BackColor = color1
            GradientColor = color2
        End Sub
    End Class

    Public NotInheritable Class DrawingUtils
        Public Shared Sub DrawImage(ByVal g As Graphics, ByVal image As Image, ByVal x As Single, ByVal y As Single, ByVal width As Single, ByVal height As Single)
            g.DrawImage(image, x, y, width, height)
        End Sub
    End Class
End Namespace
