Namespace My.Resources
    ''' <summary>
    '''   A strongly typed resource class for looking up the texts of Resources.resx.
    ''' </summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("Resources", GetType(Resources).Assembly)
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

        Friend ReadOnly Property ERROR_GeneralURLFormatError() As String
            Get
                Return ResourceManager.GetString("ERROR_GeneralURLFormatError", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ERROR_InvalidTemplateXMLString() As String
            Get
                Return ResourceManager.GetString("ERROR_InvalidTemplateXMLString", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ERROR_RelativeURLInvalid() As String
            Get
                Return ResourceManager.GetString("ERROR_RelativeURLInvalid", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ERROR_TooShortURL() As String
            Get
                Return ResourceManager.GetString("ERROR_TooShortURL", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MSG_DocZoomConfigEditorNotFound() As String
            Get
                Return ResourceManager.GetString("MSG_DocZoomConfigEditorNotFound", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MSG_DocZoomInstallerNotFound() As String
            Get
                Return ResourceManager.GetString("MSG_DocZoomInstallerNotFound", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MSG_RelatedAppNotStarted() As String
            Get
                Return ResourceManager.GetString("MSG_RelatedAppNotStarted", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TemplateFileNotRead() As String
            Get
                Return ResourceManager.GetString("TemplateFileNotRead", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Dialog_AllFiles() As String
            Get
                Return ResourceManager.GetString("Dialog_AllFiles", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Dialog_SupportedImageFormat() As String
            Get
                Return ResourceManager.GetString("Dialog_SupportedImageFormat", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Dialog_SupportedMediaFormat() As String
            Get
                Return ResourceManager.GetString("Dialog_SupportedMediaFormat", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Dialog_SupportedMusicFormat() As String
            Get
                Return ResourceManager.GetString("Dialog_SupportedMusicFormat", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Dialog_SupportedVideoFormat() As String
            Get
                Return ResourceManager.GetString("Dialog_SupportedVideoFormat", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Dialog_TextFile() As String
            Get
                Return ResourceManager.GetString("Dialog_TextFile", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Dialog_XMLFile() As String
            Get
                Return ResourceManager.GetString("Dialog_XMLFile", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Dialog_XamlFile() As String
            Get
                Return ResourceManager.GetString("Dialog_XamlFile", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MSG_AskApplyWidgetInitiParamAutoCompletion() As String
            Get
                Return ResourceManager.GetString("MSG_AskApplyWidgetInitiParamAutoCompletion", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MSG_ConfirmDelete() As String
            Get
                Return ResourceManager.GetString("MSG_ConfirmDelete", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MSG_InitParamNoRequired() As String
            Get
                Return ResourceManager.GetString("MSG_InitParamNoRequired", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MSG_WidgetNotSelected() As String
            Get
                Return ResourceManager.GetString("MSG_WidgetNotSelected", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TEXT_Confirm() As String
            Get
                Return ResourceManager.GetString("TEXT_Confirm", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TEXT_Error() As String
            Get
                Return ResourceManager.GetString("TEXT_Error", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TEXT_WidgetNotInstalled() As String
            Get
                Return ResourceManager.GetString("TEXT_WidgetNotInstalled", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
