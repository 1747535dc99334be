Namespace My.Resources
    ''' <summary>
    '''   A strongly typed resource class for looking up the texts of WidgetEditorResources.resx.
    ''' </summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module WidgetEditorResources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("WidgetEditorResources", GetType(WidgetEditorResources).Assembly)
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

        Friend ReadOnly Property Label_Description() As String
            Get
                Return ResourceManager.GetString("Label_Description", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Label_Widget() As String
            Get
                Return ResourceManager.GetString("Label_Widget", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Msg_WidgetSelectionChanged() As String
            Get
                Return ResourceManager.GetString("Msg_WidgetSelectionChanged", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Text_Apply() As String
            Get
                Return ResourceManager.GetString("Text_Apply", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Text_OpenConfigEditor() As String
            Get
                Return ResourceManager.GetString("Text_OpenConfigEditor", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Text_OpenWidgetManual() As String
            Get
                Return ResourceManager.GetString("Text_OpenWidgetManual", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Text_Option() As String
            Get
                Return ResourceManager.GetString("Text_Option", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Text_Value() As String
            Get
                Return ResourceManager.GetString("Text_Value", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Text_WidgetInitOptions() As String
            Get
                Return ResourceManager.GetString("Text_WidgetInitOptions", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Text_WidgetSelection() As String
            Get
                Return ResourceManager.GetString("Text_WidgetSelection", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Tooltip_Apply() As String
            Get
                Return ResourceManager.GetString("Tooltip_Apply", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
