Namespace wizDeepClickEditor
''' <summary>
''' Base on System.EventArgs
''' </summary>
''' <remarks></remarks>
Friend Class WidgetEventArgs
    Inherits System.EventArgs
    ''' <summary>
    ''' The current item
    ''' </summary>
    Friend Widget As minoFen.WidgetClassInfo
End Class
End Namespace
