' Edits a saved widget's class selection and initialization parameters inside a Syncfusion grid. A
' tree of installed widgets feeds a popup combo box. The host sets WidgetInfos and
' WidgetManagerControl before the control loads. Load fills the tree, then the one-shot timer
' copies the saved dzWidgetInfo into the controls. Picking a different leaf only updates
' _AssemblyName/_ClassName; Apply then rebuilds the grid and records that class as the accepted
' one. Reading WidgetInfos writes the grid rows back into the same dzWidgetInfo object.
Imports Syncfusion.Windows.Forms.Grid
Imports System.IO
Imports minoFen
Imports wizDeepClickEditor.ButtonEditCell

Namespace wizDeepClickEditor
Partial Class ucWidgetInfoEditor

#Region "内部变量"

    '保存的小工具信息。
    Private widgetInfo As dzWidgetInfo
    ''' <summary>
    ''' Supplied by the host through WidgetManagerControl and used for every class, image and
    ''' file-path lookup except tree filling, which goes through Helpers.HelperModule.WidgetManager.
    ''' </summary>
    Private WidgetManager As Widgets.WidgetManager
    ''' <summary>
    ''' _OldAssemblyName/_OldClassName hold the widget that was loaded or last applied, while
    ''' _AssemblyName/_ClassName follow the current tree pick; comparing the two class names tells
    ''' whether the grid still matches the pick.
    ''' </summary>
    Private _OldAssemblyName As String
    Private _OldClassName As String
    Private _AssemblyName As String
    Private _ClassName As String
    ''' <summary>
    ''' Cast to WidgetClassInfo.EnumAutoCompletionTarget when the tree is filled, so its integer
    ''' values must line up with that enum; it only takes effect if set before Load.
    ''' </summary>
    Private _WidgetControlType As EnumWidgetControlType
    Friend Event WidgetInfoChanged(ByVal sender As Object, ByVal e As WidgetEventArgs)
    Friend Event WidgetInfoLoaded(ByVal sender As Object, ByVal e As EventArgs)
    Friend Enum EnumWidgetControlType As Integer
        All
        PopUpWidgetOnly
        WidgetControlOnly
    End Enum

#End Region

    ''' <summary>
    ''' Only class names are compared, so two assemblies with the same class name count as
    ''' unchanged; True means a new leaf was picked but not yet applied.
    ''' </summary>
    Friend ReadOnly Property CheckChangedWidget() As Boolean
        Get
            Return Not (_OldClassName = _ClassName)
        End Get
    End Property

    Friend Property WidgetControlType() As EnumWidgetControlType
        Get
            Return _WidgetControlType
        End Get
        Set(ByVal value As EnumWidgetControlType)
            _WidgetControlType = value
        End Set
    End Property

    Friend WriteOnly Property WidgetManagerControl() As Widgets.WidgetManager
        Set(ByVal value As Widgets.WidgetManager)
            WidgetManager = value
        End Set
    End Property
    ''' <summary>
    ''' Each read first rebuilds widgetInfo's assembly, class and parameter list from the current
    ''' grid, so the returned object reflects unsaved edits; the setter stores the reference that
    ''' ShowWidgetToControls later reads.
    ''' </summary>
    Friend Property WidgetInfos() As minoFen.dzWidgetInfo
        Get
            Me.GetWidgetInfo()
            Return widgetInfo
        End Get
        Set(ByVal value As minoFen.dzWidgetInfo)
            widgetInfo = value
        End Set
    End Property

    '获取小工具类信息
    Friend ReadOnly Property WidgetClassInfo() As minoFen.WidgetClassInfo
        Get
            ' Uses the current pick, not the applied one, so it can differ from the grid's
            ' contents until Apply is clicked.
            Return WidgetManager.GetWidgetClassInfo(_AssemblyName, _ClassName)
        End Get
    End Property

#Region "窗体事件"


    Friend Sub SetControlLanguage()

        Me.groupWidgetSelection.Text = My.Resources.WidgetEditorResources.Text_WidgetSelection
        Me.lblWidgetName.Text = My.Resources.WidgetEditorResources.Label_Widget
        Me.lblDescription.Text = My.Resources.WidgetEditorResources.Label_Description
        Me.btnApplyToParamGrid.Text = My.Resources.WidgetEditorResources.Text_Apply
        Me.groupWidgetParamSetting.Text = My.Resources.WidgetEditorResources.Text_WidgetInitOptions
        ' Row 0 is the grid header; column 1 holds the option title and column 2 its value, the
        ' layout every other method relies on.
        Me.gridParams(0, 1).Text = My.Resources.WidgetEditorResources.Text_Option
        Me.gridParams(0, 2).Text = My.Resources.WidgetEditorResources.Text_Value
        Me.btnOpenConfigEditor.Text = My.Resources.WidgetEditorResources.Text_OpenConfigEditor
        Me.btnOpenWidgetManual.Text = My.Resources.WidgetEditorResources.Text_OpenWidgetManual
        Me.WidgetInfoEditorFormToolTip.SetToolTip(Me.btnApplyToParamGrid, My.Resources.WidgetEditorResources.Tooltip_Apply)

    End Sub

    ''' <summary>
    ''' 创建参数编辑控件
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ucWidgetInfoEditor_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.SetControlLanguage()
        ' The custom model must be registered before SetParamCellStyle gives URL cells the
        ' "ButtonEditCell" type; the check keeps repeated loads from adding it twice.
        If Not gridParams.CellModels.ContainsKey("ButtonEditCell") Then
            gridParams.CellModels.Add("ButtonEditCell", New ButtonEditCellModel(gridParams.Model))
        End If
        Helpers.HelperModule.WidgetManager.SetNodes(tvWidgetControls, True, CType(_WidgetControlType, minoFen.WidgetClassInfo.EnumAutoCompletionTarget))
        ' Showing the saved widget is deferred to the first timer tick, after this handler has
        ' filled the tree that SetSelectedWidget searches.
        tmrInit.Start()
    End Sub

    ''' <summary>
    ''' 显示小工具信息
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub tmrInit_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrInit.Tick
        ' Stopping first makes the timer one-shot, so the saved data is shown and WidgetInfoLoaded
        ' raised only once.
        tmrInit.Stop()
        Me.ShowWidgetToControls()
        RaiseEvent WidgetInfoLoaded(Me, New EventArgs)
    End Sub

    Friend Function CheckWidgetSelection() As Boolean
        ' An empty Tag means no installable leaf is selected (SetSelectedWidget clears it for an
        ' empty class name).
        If Me.cboWidgetList.Tag = "" Then
            MessageBox.Show(My.Resources.Resources.MSG_WidgetNotSelected, My.Resources.Resources.TEXT_Confirm, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End If

        ' A newly picked class whose parameters were not yet applied also fails the check, so the
        ' host cannot save a class paired with another class's parameters.
        If Me.CheckChangedWidget Then
            MessageBox.Show(My.Resources.WidgetEditorResources.Msg_WidgetSelectionChanged, My.Resources.Resources.TEXT_Confirm, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return False
        End If

        Return True

    End Function
#End Region

    Private Sub DisableWidgetParamSetting()
        Me.groupWidgetParamSetting.Enabled = False
        Me.btnApplyToParamGrid.Enabled = False

    End Sub

    Private Sub EnableWidgetParamSetting()
        Me.groupWidgetParamSetting.Enabled = True
        Me.btnApplyToParamGrid.Enabled = True
    End Sub

    ''' <summary>
    ''' 把保存的小工具信息显示在各组件中
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ShowWidgetToControls()
        ' A class the manager still knows gets its rows from its declared init parameters, with
        ' saved values or defaults filled in; an unknown class gets one plain text row per saved
        ' parameter. Both the old and current names are then set to the saved widget, so
        ' CheckChangedWidget starts as False.
        Dim oWidgetClass As minoFen.WidgetClassInfo
        Dim oParam As Parameter
        Dim oWidget As dzWidgetInfo

        oWidget = Me.widgetInfo
        Me.SetSelectedWidget(oWidget.FullClassName)
        ' Clearing first means SetWidgetInitParamInfos below, called with IsLoadConfig True,
        ' builds fresh rows without writing defaults, leaving values to
        ' SetWidgetInitParamsToControl.
        gridParams.RowCount = 0

        oWidgetClass = WidgetManager.GetWidgetClassInfo(oWidget.AssemblyName, oWidget.FullClassName)

        If oWidgetClass IsNot Nothing Then
            Me.txtClassDescription.Text = oWidgetClass.Description
            Me.SetWidgetInitParamInfos(oWidgetClass.InitParamInfos, True)
            Me.SetWidgetInitParamsToControl(widgetInfo.Parameters, oWidgetClass.InitParamInfos)
        Else
            For Each oParam In widgetInfo.Parameters
                Me.AddParamRow(oParam, False)
            Next
        End If

        _OldAssemblyName = oWidget.AssemblyName
        _OldClassName = oWidget.FullClassName
        _AssemblyName = oWidget.AssemblyName
        _ClassName = oWidget.FullClassName

        ' An empty class name leaves the parameter area and Apply button disabled until a leaf is
        ' picked.
        If _ClassName <> "" Then
            Me.EnableWidgetParamSetting()
        Else
            Me.DisableWidgetParamSetting()
        End If

    End Sub

    ''' <summary>
    ''' 把小工具信息的参数值设置到控件，没有设置的参数使用默认值
    ''' </summary>
    ''' <param name="parameters"></param>
    ''' <param name="initParamInfos"></param>
    ''' <remarks></remarks>
    Private Sub SetWidgetInitParamsToControl(ByVal parameters As ParameterCollection, ByVal initParamInfos As List(Of InitParamInfo))
        ' Rows are matched by the parameter name kept in column 1's Tag; a saved value wins,
        ' otherwise the declared default is used, and a row matching neither keeps its text. For
        ' example, declared Speed and Color with only Speed saved as 5 gives Speed=5 and Color=its
        ' default.
        Dim paramName As String = ""
        Dim initParam As InitParamInfo
        Dim oParam As Parameter = Nothing
        Dim i As Integer

        For i = 0 To gridParams.RowCount - 1
            paramName = CStr(gridParams(i + 1, 1).Tag)
            oParam = (From p In parameters Where p.Name = paramName Select p).FirstOrDefault
            If oParam IsNot Nothing Then
                gridParams(i + 1, 2).Text = oParam.Value
            Else
                initParam = (From p In initParamInfos Where p.Name = paramName Select p).FirstOrDefault
                If initParam IsNot Nothing Then
                    gridParams(i + 1, 2).Text = initParam.DefaultValue
                End If
            End If
        Next
    End Sub

    '把控件的选择到的小工具信息赋值到widgetInfo变量中。
    Private Sub GetWidgetInfo()
        ' Parameters are cleared and rebuilt in grid order from rows 1..RowCount, so rows removed
        ' from the grid disappear from the saved info.
        Dim oParam As Parameter
        Dim i As Integer
        Dim sCellType As String
        Dim cellColor As Color

        With Me.widgetInfo
            .AssemblyName = _AssemblyName
            .FullClassName = _ClassName
            Me.widgetInfo.Parameters.Clear()

            For i = 1 To gridParams.RowCount
                oParam = New Parameter
                With oParam
                    .Name = CStr(gridParams(i, 1).Tag)
                    sCellType = gridParams(i, 2).CellType
                    ' Color cells are stored as "R,G,B" by converting the cell text with the Color
                    ' type converter, e.g. "Red" becomes "255,0,0"; text the converter rejects is
                    ' stored as white, "255,255,255".
                    If sCellType = "ColorEdit" Then
                        Try
                            cellColor = CType(System.ComponentModel.TypeDescriptor.GetConverter(GetType(Color)).ConvertFromString(gridParams(i, 2).Text), Color)
                        Catch ex As Exception
                            cellColor = Color.White
                        End Try
                        .Value = String.Format("{0},{1},{2}", cellColor.R, cellColor.G, cellColor.B)
                    Else
                        ' All other cell types keep their text with surrounding spaces trimmed.
                        .Value = gridParams(i, 2).Text.Trim
                    End If
                End With
                Me.widgetInfo.Parameters.Add(oParam)
            Next
        End With

    End Sub

    Private Sub cboWidgetList_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboWidgetList.SelectionChangeCommitted
        ' Moves focus off the combo box once a choice is committed.
        Me.Focus()
    End Sub

    ''' <summary>
    ''' 在树形控件和下拉框中选择指定的小工具
    ''' </summary>
    ''' <param name="sClassName"></param>
    ''' <remarks></remarks>
    Private Sub SetSelectedWidget(ByVal sClassName As String)
        Dim oNode As TreeNode

        ' An empty or blank name selects the first root node, so the tree must hold at least one
        ' node here; clearing the Tag marks "no widget" for CheckWidgetSelection.
        If sClassName.Trim = "" Then
            Me.tvWidgetControls.SelectedNode = Me.tvWidgetControls.Nodes(0)
            Me.cboWidgetList.Text = Me.tvWidgetControls.Nodes(0).Text
            Me.cboWidgetList.Tag = ""
            Me.picWidgetIcon.Image = My.Resources.DefaultWidgetIcons.widget_none
            Exit Sub
        End If

        ' Class names are stored in leaf Tags, so the lookup is by Tag; a match also takes its
        ' icon from the manager's image list by the node's ImageKey.
        oNode = Me.SearchNodeWithTag(Me.tvWidgetControls.Nodes, sClassName)
        If oNode IsNot Nothing Then
            Me.tvWidgetControls.SelectedNode = oNode
            Me.cboWidgetList.Text = oNode.Text
            Me.cboWidgetList.Tag = oNode.Tag
            Me.picWidgetIcon.Image = WidgetManager.WidgetImageList().Images(oNode.ImageKey)
        Else
            ' A saved class missing from the tree shows the not-installed text and warning icon;
            ' the combo's Tag is left as it was.
            Me.cboWidgetList.Text = My.Resources.Resources.TEXT_WidgetNotInstalled
            Me.picWidgetIcon.Image = My.Resources.DefaultWidgetIcons.widget_warning
            Me.DisableWidgetParamSetting()
        End If
    End Sub

    Private Sub tvWidgetControls_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.tvWidgetControls.Select()
        Me.tvWidgetControls.Focus()
    End Sub

    Private Sub cboWidgetList_DropDown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboWidgetList.DropDown
        ' Before the popup opens, the tree selection is synced to the combo: by Tag when a widget
        ' is set, otherwise by the displayed text.
        If Me.cboWidgetList.Text <> String.Empty Then
            If Me.cboWidgetList.Tag <> "" Then
                Me.tvWidgetControls.SelectedNode = Me.SearchNodeWithTag(Me.tvWidgetControls.Nodes, CStr(Me.cboWidgetList.Tag))
            Else
                Me.tvWidgetControls.SelectedNode = Me.SearchNodeWithText(Me.tvWidgetControls.Nodes, Me.cboWidgetList.Text)
            End If
        End If
        Me.tvWidgetControls.Focus()

    End Sub

    ''' <summary>
    ''' Checks every node at one level before descending, then searches each child subtree in order,
    ''' so a match at the current level beats any deeper one and returns the first found; Nothing
    ''' when absent.
    ''' </summary>
    Private Function SearchNodeWithText(ByVal nodes As TreeNodeCollection, ByVal sText As String) As TreeNode
        Dim oNode As TreeNode
        Dim oChildNode As TreeNode

        For Each oNode In nodes
            If oNode.Text = sText Then
                Return oNode
            End If
        Next

        For Each oNode In nodes
            oChildNode = Me.SearchNodeWithText(oNode.Nodes, sText)
            If oChildNode IsNot Nothing Then
                Return oChildNode
            End If
        Next

        Return Nothing
    End Function

    ''' <summary>
    ''' Same search order as SearchNodeWithText, matching on the Tag, which holds a class name on
    ''' leaves and an assembly name on their parents.
    ''' </summary>
    Private Function SearchNodeWithTag(ByVal nodes As TreeNodeCollection, ByVal sTag As String) As TreeNode
        Dim oNode As TreeNode
        Dim oChildNode As TreeNode

        For Each oNode In nodes
            If oNode.Tag = sTag Then
                Return oNode
            End If
        Next

        For Each oNode In nodes
            oChildNode = Me.SearchNodeWithTag(oNode.Nodes, sTag)
            If oChildNode IsNot Nothing Then
                Return oChildNode
            End If
        Next

        Return Nothing
    End Function

    Private Sub tvWidgetControls_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles tvWidgetControls.MouseEnter
        ' Hovering over the tree gives it focus so it reacts to the wheel and keys while the popup
        ' is open.
        If Not Me.tvWidgetControls.Focused Then
            Me.tvWidgetControls.Focus()
        End If
    End Sub

#Region "界面控件事件"

    Private Sub tvWidgetControls_NodeMouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles tvWidgetControls.NodeMouseClick
        Me.tvWidgetControls.SelectedNode = e.Node
        If Me.tvWidgetControls.SelectedNode Is Nothing Then Exit Sub

        ' Only leaves react, and only when they differ from the current pick, so clicking the
        ' selected widget again changes nothing.
        If Me.tvWidgetControls.SelectedNode.Nodes.Count = 0 AndAlso Me.cboWidgetList.Tag <> Me.tvWidgetControls.SelectedNode.Tag Then
            Me.cboWidgetList.Text = Me.tvWidgetControls.SelectedNode.Text
            Me.cboWidgetList.Tag = Me.tvWidgetControls.SelectedNode.Tag
            Me.cboWidgetList.PopupContainer.HidePopup(Syncfusion.Windows.Forms.PopupCloseType.Done)
            Me.picWidgetIcon.Image = WidgetManager.WidgetImageList().Images(Me.tvWidgetControls.SelectedNode.ImageKey)

            ' A leaf's parent Tag is its assembly name and its own Tag the class name; a root leaf
            ' or empty Tags clears the pick and disables editing.
            If Me.tvWidgetControls.SelectedNode.Parent Is Nothing OrElse Me.tvWidgetControls.SelectedNode.Parent.Tag = "" OrElse Me.tvWidgetControls.SelectedNode.Tag = "" Then
                _AssemblyName = ""
                _ClassName = ""
                Me.DisableWidgetParamSetting()
            Else
                _AssemblyName = CStr(Me.tvWidgetControls.SelectedNode.Parent.Tag)
                _ClassName = CStr(Me.tvWidgetControls.SelectedNode.Tag)
                Me.EnableWidgetParamSetting()
                ' Literal backslash-n pairs in the description are turned into line breaks for the
                ' text box.
                Me.txtClassDescription.Text = WidgetManager.GetWidgetClassInfo(_AssemblyName, _ClassName).Description.Replace("\n", vbCrLf)
                ' The grid still holds the accepted widget's parameters, so it is locked while the
                ' Apply button stays enabled to accept the new class.
                If Me.CheckChangedWidget Then
                    Me.groupWidgetParamSetting.Enabled = False
                End If
            End If
        End If
    End Sub

    Private Sub tvWidgetControls_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tvWidgetControls.DoubleClick
        ' Applies the same leaf-only selection as a single click, but without skipping a leaf that
        ' is already current.
        If Me.tvWidgetControls.SelectedNode Is Nothing Then Exit Sub
        If Me.tvWidgetControls.SelectedNode.Nodes.Count <> 0 Then Exit Sub

        Me.cboWidgetList.Text = Me.tvWidgetControls.SelectedNode.Text
        Me.cboWidgetList.Tag = Me.tvWidgetControls.SelectedNode.Tag
        Me.cboWidgetList.PopupContainer.HidePopup(Syncfusion.Windows.Forms.PopupCloseType.Done)
        Me.picWidgetIcon.Image = WidgetManager.WidgetImageList().Images(Me.tvWidgetControls.SelectedNode.ImageKey)

        If Me.tvWidgetControls.SelectedNode.Parent Is Nothing OrElse Me.tvWidgetControls.SelectedNode.Parent.Tag = "" OrElse Me.tvWidgetControls.SelectedNode.Tag = "" Then
            _AssemblyName = ""
            _ClassName = ""
            Me.DisableWidgetParamSetting()
        Else
            _AssemblyName = CStr(Me.tvWidgetControls.SelectedNode.Parent.Tag)
            _ClassName = CStr(Me.tvWidgetControls.SelectedNode.Tag)
            Me.EnableWidgetParamSetting()
            Me.txtClassDescription.Text = WidgetManager.GetWidgetClassInfo(_AssemblyName, _ClassName).Description
            If Me.CheckChangedWidget Then
                Me.groupWidgetParamSetting.Enabled = False
            End If
        End If
    End Sub

#End Region

#Region "Action"

    ''' <summary>
    ''' 应用所选的小工具，并更新相关按钮。
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ApplySelectedWidget()
        ' An empty grid is filled without asking; an existing grid is replaced only if the user
        ' answers Yes, and otherwise keeps its rows.
        If Me.gridParams.RowCount = 0 Then
            Call Me.AutoFillupInitParams()
        ElseIf MessageBox.Show(My.Resources.Resources.MSG_AskApplyWidgetInitiParamAutoCompletion, My.Resources.Resources.TEXT_Confirm, MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1) = DialogResult.Yes Then
            Call Me.AutoFillupInitParams()
        End If

        ' Accepting the pick makes CheckChangedWidget False, which re-enables the grid and lets
        ' CheckWidgetSelection pass.
        _OldAssemblyName = _AssemblyName
        _OldClassName = _ClassName
        Me.EnableWidgetParamSetting()

        ' The config editor and manual buttons are shown only when their files exist on disk for
        ' this class.
        If File.Exists(WidgetManager.GetWidgetConfigEditorFilePath(_AssemblyName, _ClassName)) Then
            Me.btnOpenConfigEditor.Visible = True
        Else
            Me.btnOpenConfigEditor.Visible = False
        End If

        If File.Exists(WidgetManager.GetWidgetManualFilePath(_AssemblyName, _ClassName)) Then
            Me.btnOpenWidgetManual.Visible = True
        Else
            Me.btnOpenWidgetManual.Visible = False
        End If
    End Sub

    Private Sub btnApplyToParamGrid_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApplyToParamGrid.Click
        Dim oWidgetClass As minoFen.WidgetClassInfo

        Me.ApplySelectedWidget()
        oWidgetClass = WidgetManager.GetWidgetClassInfo(_AssemblyName, _ClassName)
        ' The event fires only when the manager still resolves the applied class; its args carry
        ' that class info.
        If oWidgetClass IsNot Nothing Then
            RaiseEvent WidgetInfoChanged(Me, New WidgetEventArgs With {.Widget = oWidgetClass})
        End If
    End Sub

#End Region

#Region "INIT参数设置设置与获取"

    ''' <summary>
    ''' 根据小工具的类填充初始化参数。
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub AutoFillupInitParams()
        Dim classInfo As minoFen.WidgetClassInfo

        classInfo = WidgetManager.GetWidgetClassInfo(_AssemblyName, _ClassName)
        If classInfo Is Nothing Then Exit Sub

        ' A class without init parameters shows a notice and leaves the grid empty.
        If classInfo.InitParamInfos.Count = 0 Then
            MsgBox(My.Resources.Resources.MSG_InitParamNoRequired, MsgBoxStyle.Information)
            Me.gridParams.RowCount = 0
        Else
            Me.SetWidgetInitParamInfos(classInfo.InitParamInfos, False)
        End If

    End Sub

    ''' <summary>
    ''' 将小工具初始化参数设置到控件
    ''' </summary>
    ''' <param name="initParams"></param>
    ''' <param name="IsLoadConfig"></param>
    ''' <remarks></remarks>
    Private Sub SetWidgetInitParamInfos(ByVal initParams As List(Of InitParamInfo), ByVal IsLoadConfig As Boolean)
        Dim i As Integer

        ' For a fresh fill, resetting to zero rows first drops the old rows' cell styles before
        ' new rows are created; when loading a saved config, the caller has already cleared the
        ' grid.
        If Not IsLoadConfig Then
            gridParams.RowCount = 0
        End If
        gridParams.RowCount = initParams.Count

        For i = 0 To initParams.Count - 1
            ' Column 1's Tag keeps the parameter name used for matching and saving, while its Text
            ' shows the friendlier Title and its tip the description.
            gridParams(i + 1, 1).Tag = initParams(i).Name
            gridParams(i + 1, 1).Text = initParams(i).Title
            gridParams(i + 1, 1).CellTipText = initParams(i).Description
            Me.SetParamCellStyle(i + 1, initParams(i))
            ' Disabling column 1 keeps option names fixed; only values in column 2 are edited.
            gridParams(i + 1, 1).Enabled = False
            ' Loading a saved config leaves values blank here so SetWidgetInitParamsToControl can
            ' decide between saved and default values.
            If Not IsLoadConfig Then
                gridParams(i + 1, 2).Text = initParams(i).DefaultValue
            End If
        Next
    End Sub

    ''' <summary>
    ''' 根据参数类型设置参数单元格的编辑方式。
    ''' </summary>
    ''' <param name="row"></param>
    ''' <param name="pamInfo"></param>
    ''' <remarks></remarks>
    Private Sub SetParamCellStyle(ByVal row As Integer, ByVal pamInfo As InitParamInfo)
        Dim oCellStyle As GridStyleInfo
        Dim oButtonEditProps As ButtonEditStyleProperties
        Dim boolList As System.Collections.Specialized.StringCollection
        Dim enumList As System.Collections.Specialized.StringCollection
        Dim enumValues() As String
        Dim i As Integer

        oCellStyle = gridParams(row, 2)
        ' String, Integer, Double and RegX keep the grid's default text cell; None only writes the
        ' default value.
        Select Case pamInfo.ParamType
            Case InitParamInfo.EnumParameterType.None
                oCellStyle.Text = pamInfo.DefaultValue
            Case InitParamInfo.EnumParameterType.URL
                oCellStyle.CellType = "ButtonEditCell"
                oButtonEditProps = New ButtonEditStyleProperties(oCellStyle)
                ' URL parameters get a "..." button whose click opens the file dialog in
                ' gridParams_CellButtonClicked.
                oButtonEditProps.ButtonEditInfo.ButtonEditType = ButtonType.None
                oButtonEditProps.ButtonEditInfo.Text = "..."
            Case InitParamInfo.EnumParameterType.[String]
            Case InitParamInfo.EnumParameterType.[Integer]
            Case InitParamInfo.EnumParameterType.[Double]
            Case InitParamInfo.EnumParameterType.[Enum]
                ' ParamTypeData lists the choices separated by commas, trimmed, e.g. "Small,
                ' Medium ,Large" gives Small, Medium and Large.
                enumValues = pamInfo.ParamTypeData.Split(","c)
                For i = 0 To enumValues.Count - 1
                    enumValues(i) = enumValues(i).Trim
                Next
                enumList = New System.Collections.Specialized.StringCollection
                enumList.AddRange(enumValues)
                oCellStyle.CellType = "ComboBox"
                oCellStyle.ChoiceList = enumList
            Case InitParamInfo.EnumParameterType.Color
                oCellStyle.CellType = "ColorEdit"
            Case InitParamInfo.EnumParameterType.RegX
            Case InitParamInfo.EnumParameterType.[Boolean]
                boolList = New System.Collections.Specialized.StringCollection
                boolList.AddRange(New String() {"True", "False"})
                oCellStyle.CellType = "ComboBox"
                oCellStyle.ChoiceList = boolList
        End Select

        ' The InitParamInfo stored on the value cell is what the button-click handler and
        ' GetConfigEditorArguments read back.
        gridParams(row, 2).Tag = pamInfo
    End Sub

    ''' <summary>
    ''' 添加参数行。
    ''' </summary>
    ''' <param name="oParam"></param>
    ''' <param name="insertAtCurrentRow"></param>
    ''' <remarks></remarks>
    Private Sub AddParamRow(ByVal oParam As Parameter, ByVal insertAtCurrentRow As Boolean)
        Dim row As Integer

        ' Rows are 1-based. An empty grid gets row 1; with insertAtCurrentRow and a current data
        ' row, the new row goes just after it (current row 2 of 3 inserts a new row 3, pushing the
        ' old row 3 to 4); otherwise it is appended at the end.
        row = gridParams.RowCount
        If gridParams.RowCount = 0 Then
            gridParams.RowCount = 1
            row = 1
        ElseIf gridParams.CurrentCell IsNot Nothing AndAlso insertAtCurrentRow AndAlso gridParams.CurrentCell.RowIndex >= 1 Then
            gridParams.Model.Rows.InsertRange(gridParams.CurrentCell.RowIndex + 1, 1)
            row = gridParams.CurrentCell.RowIndex + 1
        Else
            gridParams.Model.Rows.InsertRange(gridParams.RowCount + 1, 1)
            row = gridParams.RowCount
        End If

        With gridParams
            ' Raw rows have no InitParamInfo, so the name serves as both title and matching Tag.
            .Item(row, 1).Text = oParam.Name
            .Item(row, 1).Tag = oParam.Name
            .Item(row, 2).Text = oParam.Value
        End With
    End Sub

    Private Sub RemoveSelectedRows()
        Dim oRange As GridRangeInfo

        ' Each selected block of whole rows is removed from its top row to its bottom row.
        For Each oRange In gridParams.Selections.GetSelectedRows(False, False)
            gridParams.Rows.RemoveRange(oRange.Top, oRange.Bottom)
        Next
    End Sub

    Private Sub btnClearParams_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' Only Yes clears the grid; No, Cancel and the default second button leave it as it is.
        If MessageBox.Show(My.Resources.Resources.MSG_ConfirmDelete, My.Resources.Resources.TEXT_Confirm, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
            gridParams.RowCount = 0
        End If
    End Sub

#Region "打開具體參數的文件對話框"

    ''' <summary>
    ''' 打開文件，並設定值到單元格。
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub gridParams_CellButtonClicked(ByVal sender As Object, ByVal e As GridCellButtonClickedEventArgs) Handles gridParams.CellButtonClicked
        Dim sBasePath As String
        Dim sSubFolder As String
        Dim pamInfo As InitParamInfo
        Dim sParamTypeData As String
        Dim oTreatmentForm As frmSelectLocalFileTreatment

        Try
            '获取内容基础文件夹。
            sBasePath = My.Settings.ContentsBasePath
            ' Copied files go to a Widgets subfolder named after the current class inside the
            ' contents base folder.
            sSubFolder = "Widgets\" & _ClassName
            pamInfo = CType(gridParams(e.RowIndex, e.ColIndex).Tag, InitParamInfo)

            ' Only value cells of URL parameters react; other cells carry no InitParamInfo or have
            ' no file meaning.
            If pamInfo Is Nothing Then Exit Sub
            If e.ColIndex <> 2 Then Exit Sub
            '如果参数类型是URL
            If pamInfo.ParamType <> InitParamInfo.EnumParameterType.URL Then Exit Sub

            ' ParamTypeData, compared in lowercase, picks the dialog filter; unknown values allow
            ' all files.
            sParamTypeData = pamInfo.ParamTypeData.ToLower
            Select Case sParamTypeData
                Case "image"
                    FileDialog.Filter = My.Resources.Resources.Dialog_SupportedImageFormat & "|*.bmp;*.gif;*.jpg;*.jpeg;*.png|" & My.Resources.Resources.Dialog_AllFiles & "|*.*"
                Case "video"
                    FileDialog.Filter = My.Resources.Resources.Dialog_SupportedVideoFormat & Helpers.FileHelper.GetVideoFilter(True, True)
                Case "music"
                    FileDialog.Filter = My.Resources.Resources.Dialog_SupportedMusicFormat & "|*.mp3;*.wav;*.wma|" & My.Resources.Resources.Dialog_AllFiles & "|*.*"
                Case "media"
                    FileDialog.Filter = My.Resources.Resources.Dialog_SupportedMediaFormat & Helpers.FileHelper.GetMediaFilter(True, True)
                Case "xaml"
                    FileDialog.Filter = My.Resources.Resources.Dialog_XamlFile & "|*.xaml"
                Case "xml"
                    FileDialog.Filter = My.Resources.Resources.Dialog_XMLFile & "|*.xml|" & My.Resources.Resources.Dialog_AllFiles & "|*.*"
                Case "text"
                    FileDialog.Filter = My.Resources.Resources.Dialog_TextFile & "|*.txt|" & My.Resources.Resources.Dialog_AllFiles & "|*.*"
                Case Else
                    FileDialog.Filter = My.Resources.Resources.Dialog_AllFiles & "|*.*"
            End Select

            ' Without a usable base folder the chosen absolute path is stored as is.
            If sBasePath = "" OrElse Not Directory.Exists(sBasePath) Then
                If FileDialog.ShowDialog() = DialogResult.OK Then
                    gridParams(e.RowIndex, e.ColIndex).Text = FileDialog.FileName
                End If
            ElseIf FileDialog.ShowDialog() = DialogResult.OK Then
                If FileDialog.FileName.ToLower.StartsWith(sBasePath.TrimEnd(Path.DirectorySeparatorChar).ToLower & Path.DirectorySeparatorChar) Then
                    ' Files inside the base folder are stored relative with forward slashes; for
                    ' example base C:\Contents and file C:\Contents\img\a.png give "/img/a.png".
                    ' The prefix test ignores case and ends at a separator, so C:\Contents2 is outside.
                    gridParams(e.RowIndex, e.ColIndex).Text = FileDialog.FileName.Substring(sBasePath.Length).Replace(CStr(Path.DirectorySeparatorChar), "/")
                ElseIf Helpers.StringHelper.IsNetworkPath(FileDialog.FileName) Then
                    gridParams(e.RowIndex, e.ColIndex).Text = FileDialog.FileName
                ElseIf Helpers.StringHelper.IsLocalDrivePath(FileDialog.FileName) Then
                    ' Local-drive files outside the base folder are copied in after confirmation,
                    ' unless the setting skips the dialog; declining leaves the cell unchanged.
                    If My.Settings.DoNotShowRelativePathWarningDialog OrElse (New frmConfirmCopyFileToContentBaseFolder).ShowDialog() = DialogResult.OK Then
                        Me.CopyToContentsFolder(gridParams(e.RowIndex, e.ColIndex).Text, FileDialog.FileName, sBasePath, sSubFolder)
                    End If
                Else
                    ' Any other path lets the user choose between copying into the contents folder
                    ' and linking to the absolute path.
                    oTreatmentForm = New frmSelectLocalFileTreatment With {.SourceFilePath = FileDialog.FileName}
                    If oTreatmentForm.ShowDialog() = DialogResult.OK Then
                        Select Case oTreatmentForm.FileTreatment
                            Case frmSelectLocalFileTreatment.EnumLocalFileTreatment.CopyToContentsFolder
                                Me.CopyToContentsFolder(gridParams(e.RowIndex, e.ColIndex).Text, FileDialog.FileName, sBasePath, sSubFolder)
                            Case frmSelectLocalFileTreatment.EnumLocalFileTreatment.Link
                                gridParams(e.RowIndex, e.ColIndex).Text = FileDialog.FileName
                        End Select
                    End If
                End If
            End If

            gridParams.CurrentCell.Refresh()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, My.Resources.Resources.TEXT_Error)
        End Try
    End Sub

    ''' <summary>
    ''' 把文件复制到内容文件夹，并返回相对路径。
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CopyToContentsFolder(ByRef sCellText As String, ByVal sSourceFile As String, ByVal sBasePath As String, ByVal sSubFolder As String)
        ' sCellText is ByRef, so passing a cell's Text property means VB writes the new value back
        ' into the cell after the call; an empty result from the copy helper leaves the cell as it
        ' was.
        Dim sTarget As String

        Try
            sTarget = Helpers.FileHelper.CopyFileToFolder(sSourceFile, sBasePath, sSubFolder)
            If sTarget <> "" Then
                ' The relative path is cut by the base path's length, e.g. base C:\Contents and
                ' target C:\Contents\Widgets\Clock\a.png give /Widgets/Clock/a.png.
                sCellText = sTarget.Substring(sBasePath.Length).Replace(CStr(Path.DirectorySeparatorChar), "/")
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, My.Resources.Resources.TEXT_Error)
        End Try
    End Sub

#End Region

#End Region

    ''' <summary>
    ''' True only when class and assembly both resolve and a non-empty config editor file name
    ''' exists in the assembly folder; resolving also shows the description and enables Apply.
    ''' </summary>
    Private Function HasWidgetConfigEditor(ByVal sAssemblyName As String, ByVal sClassName As String) As Boolean
        Dim oAssembly As WidgetAssemblyInfo
        Dim oClass As minoFen.WidgetClassInfo
        Dim sPath As String

        oClass = WidgetManager.GetWidgetClassInfo(sAssemblyName, sClassName)
        oAssembly = WidgetManager.GetWidgetAssemblyInfo(sAssemblyName)
        If oClass Is Nothing Then Return False
        If oAssembly Is Nothing Then Return False

        Me.txtClassDescription.Text = oClass.Description
        Me.btnApplyToParamGrid.Enabled = True
        sPath = Path.Combine(oAssembly.WidgetAssemblyFolder, oClass.WidgetConfigEditorFile)

        If oClass.WidgetConfigEditorFile = "" Then Return False
        If Not File.Exists(sPath) Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Same checks and side effects as HasWidgetConfigEditor, but returns the Boolean as text,
    ''' "True" or "False".
    ''' </summary>
    Private Function CheckWidgetConfigEditor(ByVal sAssemblyName As String, ByVal sClassName As String) As String
        Dim oAssembly As WidgetAssemblyInfo
        Dim oClass As minoFen.WidgetClassInfo
        Dim sPath As String

        oClass = WidgetManager.GetWidgetClassInfo(sAssemblyName, sClassName)
        oAssembly = WidgetManager.GetWidgetAssemblyInfo(sAssemblyName)
        If oClass Is Nothing Then Return CStr(False)
        If oAssembly Is Nothing Then Return CStr(False)

        Me.txtClassDescription.Text = oClass.Description
        Me.btnApplyToParamGrid.Enabled = True
        sPath = Path.Combine(oAssembly.WidgetAssemblyFolder, oClass.WidgetConfigEditorFile)

        If oClass.WidgetConfigEditorFile = "" OrElse Not File.Exists(sPath) Then
            Return CStr(False)
        End If
        Return CStr(True)
    End Function

    Private Sub btnOpenConfigEditor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpenConfigEditor.Click
        Dim fileFullPath As String
        Dim oWidgetEditor As System.Diagnostics.Process

        Try
            ' The path comes from the current pick, which matches the grid only after Apply.
            fileFullPath = WidgetManager.GetWidgetConfigEditorFilePath(_AssemblyName, _ClassName)
            If File.Exists(fileFullPath) Then
                oWidgetEditor = New System.Diagnostics.Process
                With oWidgetEditor.StartInfo
                    .FileName = fileFullPath
                    .Arguments = Me.GetConfigEditorArguments()
                    .WindowStyle = ProcessWindowStyle.Normal
                End With
                ' Disposing the Process object afterwards frees only the local handle; the started
                ' editor keeps running.
                oWidgetEditor.Start()
                oWidgetEditor.Dispose()
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' 生成配置编辑器的命令行参数。
    ''' </summary>
    ''' <remarks></remarks>
    Private Function GetConfigEditorArguments() As String
        Dim sArguments As String
        Dim pamInfo As InitParamInfo
        Dim i As Integer

        ' The base path is always passed; each XML-file URL parameter with at least two characters
        ' of text then adds a switch, e.g. /ContentsBasePath:"C:\Contents"
        ' /Data:"C:\Contents\data.xml" for a parameter named Data.
        sArguments = "/ContentsBasePath:""" & My.Settings.ContentsBasePath & """"
        If gridParams.RowCount <= 0 Then Return sArguments

        For i = 1 To gridParams.RowCount
            If gridParams(i, 2).Tag IsNot Nothing Then
                If TypeOf gridParams(i, 2).Tag Is InitParamInfo Then
                    If gridParams(i, 2).Text.Trim.Length > 1 Then
                        pamInfo = CType(gridParams(i, 2).Tag, InitParamInfo)
                        If pamInfo.ParamType = InitParamInfo.EnumParameterType.URL Then
                            If pamInfo.ParamTypeData.ToLower = "xml" Then
                                sArguments &= String.Format(" /{0}:""{1}""", pamInfo.Name, Me.GetFullContentsPath(gridParams(i, 2).Text.Trim, My.Settings.ContentsBasePath))
                            End If
                        End If
                    End If
                End If
            End If
        Next

        Return sArguments
    End Function

    Private Function GetFullContentsPath(ByVal sRelativePath As String, ByVal sBasePath As String) As String
        Dim sPath As String

        ' Converts a stored relative path back to an absolute one: "/img/a.png" with base
        ' C:\Contents becomes C:\Contents\img\a.png; the leading separator is dropped so
        ' Path.Combine does not treat it as rooted.
        sPath = sRelativePath.Replace("/", CStr(Path.DirectorySeparatorChar))
        If sPath.StartsWith(CStr(Path.DirectorySeparatorChar)) Then
            sPath = sPath.Substring(1)
        End If
        Return Path.Combine(sBasePath, sPath)
    End Function

    Private Sub btnOpenWidgetManual_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpenWidgetManual.Click
        Dim sManualPath As String
        Dim oProcess As System.Diagnostics.Process

        Try
            ' Opens the manual file for the current pick only when it exists; failures are shown
            ' as a message.
            sManualPath = WidgetManager.GetWidgetManualFilePath(_AssemblyName, _ClassName)
            If File.Exists(sManualPath) Then
                oProcess = New System.Diagnostics.Process
                With oProcess.StartInfo
                    .FileName = sManualPath
                    .WindowStyle = ProcessWindowStyle.Normal
                End With
                oProcess.Start()
                oProcess.Dispose()
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub gridParams_CellClick(ByVal sender As Object, ByVal e As Syncfusion.Windows.Forms.Grid.GridCellClickEventArgs) Handles gridParams.CellClick

    End Sub

End Class
End Namespace
