Namespace My.Resources
    ''' <summary>
    '''   A strongly typed resource class for looking up the texts of DefaultWidgetIcons.resx.
    ''' </summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module DefaultWidgetIcons

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("DefaultWidgetIcons", GetType(DefaultWidgetIcons).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        Friend ReadOnly Property widget_none() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("widget_none", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property widget_warning() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("widget_warning", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
