Imports Syncfusion.Windows.Forms.Grid

Namespace wizDeepClickEditor.ButtonEditCell
    ''' <summary>
    ''' The button settings of one cell, kept in the cell's style, so every ButtonEditStyleProperties
    ''' made on the same style sees the same ButtonEditInfo.
    ''' </summary>
    Public Class ButtonEditStyleProperties
        ''' <summary>
        ''' The button settings live in this style's CustomProperties, not in this object, so
        ''' wrappers of one style share them.
        ''' </summary>
        Private ReadOnly style As GridStyleInfo

        Public Sub New(ByVal style As GridStyleInfo)
            Me.style = style
        End Sub

        Public ReadOnly Property ButtonEditInfo As ButtonEditInfo
            Get
                Dim info As Object = Nothing
                ' On the first read, a new ButtonEditInfo is stored under the "ButtonEditInfo"
                ' key, so later reads return that same instance and changes made through it stay
                ' in the style.
                If Not style.CustomProperties.TryGetValue("ButtonEditInfo", info) Then
                    info = New ButtonEditInfo
                    style.CustomProperties("ButtonEditInfo") = info
                End If
                ' If the key holds anything other than a ButtonEditInfo, this cast throws
                ' InvalidCastException.
                Return CType(info, ButtonEditInfo)
            End Get
        End Property
    End Class

    Public Class ButtonEditInfo
        Public Property IsLeft As Boolean
        ''' <summary>
        ''' A new info starts as an enabled, 20-pixel button with no type, no text, system control
        ''' colours and centred text.
        ''' </summary>
        Public Property Width As Integer = 20
        Public Property Enabled As Boolean = True
        Public Property ButtonEditType As ButtonType = ButtonType.None
        Public Property Image As Image
        Public Property BackColor As Color = SystemColors.Control
        Public Property ForceBackColor As Boolean
        Public Property Text As String = ""
        Public Property TextColor As Color = SystemColors.ControlText
        Public Property HorizontalAlignment As GridHorizontalAlignment = GridHorizontalAlignment.Center
        Public Property VerticalAlignment As GridVerticalAlignment = GridVerticalAlignment.Middle
    End Class

    Public Enum ButtonType
        None
        Up
        Redo
        Down
        Left
        Leftend
        Browse
        Check
        Right
        Rightend
        Undo
        Image
    End Enum
End Namespace
