Imports Syncfusion.Windows.Forms.Grid

Namespace wizDeepClickEditor
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucWidgetInfoEditor
    Inherits System.Windows.Forms.UserControl

    'UserControl 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意:  以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ucWidgetInfoEditor))
        Dim GridBaseStyle1 As Syncfusion.Windows.Forms.Grid.GridBaseStyle = New Syncfusion.Windows.Forms.Grid.GridBaseStyle()
        Dim GridBaseStyle2 As Syncfusion.Windows.Forms.Grid.GridBaseStyle = New Syncfusion.Windows.Forms.Grid.GridBaseStyle()
        Dim GridBaseStyle3 As Syncfusion.Windows.Forms.Grid.GridBaseStyle = New Syncfusion.Windows.Forms.Grid.GridBaseStyle()
        Dim GridBaseStyle4 As Syncfusion.Windows.Forms.Grid.GridBaseStyle = New Syncfusion.Windows.Forms.Grid.GridBaseStyle()
        Dim GridRangeStyle1 As Syncfusion.Windows.Forms.Grid.GridRangeStyle = New Syncfusion.Windows.Forms.Grid.GridRangeStyle()
        Dim GridRangeStyle2 As Syncfusion.Windows.Forms.Grid.GridRangeStyle = New Syncfusion.Windows.Forms.Grid.GridRangeStyle()
        Dim GridRangeStyle3 As Syncfusion.Windows.Forms.Grid.GridRangeStyle = New Syncfusion.Windows.Forms.Grid.GridRangeStyle()
        Me.groupWidgetSelection = New System.Windows.Forms.GroupBox()
        Me.picWidgetIcon = New System.Windows.Forms.PictureBox()
        Me.cboWidgetList = New Syncfusion.Windows.Forms.Tools.ComboDropDown()
        Me.tvWidgetControls = New System.Windows.Forms.TreeView()
        Me.btnApplyToParamGrid = New System.Windows.Forms.Button()
        Me.txtClassDescription = New System.Windows.Forms.TextBox()
        Me.lblDescription = New System.Windows.Forms.Label()
        Me.lblWidgetName = New System.Windows.Forms.Label()
        Me.btnOpenConfigEditor = New System.Windows.Forms.Button()
        Me.groupWidgetParamSetting = New System.Windows.Forms.GroupBox()
        Me.FlowLayoutPanel1 = New System.Windows.Forms.FlowLayoutPanel()
        Me.btnOpenWidgetManual = New System.Windows.Forms.Button()
        Me.gridParams = New Syncfusion.Windows.Forms.Grid.GridControl()
        Me.FileDialog = New System.Windows.Forms.OpenFileDialog()
        Me.WidgetInfoEditorFormToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.tmrInit = New System.Windows.Forms.Timer(Me.components)
        Me.groupWidgetSelection.SuspendLayout()
        CType(Me.picWidgetIcon, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboWidgetList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.groupWidgetParamSetting.SuspendLayout()
        Me.FlowLayoutPanel1.SuspendLayout()
        CType(Me.gridParams, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'groupWidgetSelection
        '
        resources.ApplyResources(Me.groupWidgetSelection, "groupWidgetSelection")
        Me.groupWidgetSelection.Controls.Add(Me.picWidgetIcon)
        Me.groupWidgetSelection.Controls.Add(Me.cboWidgetList)
        Me.groupWidgetSelection.Controls.Add(Me.btnApplyToParamGrid)
        Me.groupWidgetSelection.Controls.Add(Me.txtClassDescription)
        Me.groupWidgetSelection.Controls.Add(Me.lblDescription)
        Me.groupWidgetSelection.Controls.Add(Me.lblWidgetName)
        Me.groupWidgetSelection.Name = "groupWidgetSelection"
        Me.groupWidgetSelection.TabStop = False
        '
        'picWidgetIcon
        '
        Me.picWidgetIcon.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.picWidgetIcon, "picWidgetIcon")
        Me.picWidgetIcon.Name = "picWidgetIcon"
        Me.picWidgetIcon.TabStop = False
        '
        'cboWidgetList
        '
        resources.ApplyResources(Me.cboWidgetList, "cboWidgetList")
        Me.cboWidgetList.BackColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(242, Byte), Integer), CType(CType(251, Byte), Integer))
        Me.cboWidgetList.BeforeTouchSize = New System.Drawing.Size(351, 20)
        Me.cboWidgetList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboWidgetList.Name = "cboWidgetList"
        Me.cboWidgetList.PopupControl = Me.tvWidgetControls
        Me.cboWidgetList.Style = Syncfusion.Windows.Forms.VisualStyle.Office2007
        '
        'tvWidgetControls
        '
        Me.tvWidgetControls.BackColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(242, Byte), Integer), CType(CType(251, Byte), Integer))
        Me.tvWidgetControls.HideSelection = False
        Me.tvWidgetControls.HotTracking = True
        Me.tvWidgetControls.ItemHeight = 34
        resources.ApplyResources(Me.tvWidgetControls, "tvWidgetControls")
        Me.tvWidgetControls.Name = "tvWidgetControls"
        Me.tvWidgetControls.Nodes.AddRange(New System.Windows.Forms.TreeNode() {CType(resources.GetObject("tvWidgetControls.Nodes"), System.Windows.Forms.TreeNode), CType(resources.GetObject("tvWidgetControls.Nodes1"), System.Windows.Forms.TreeNode), CType(resources.GetObject("tvWidgetControls.Nodes2"), System.Windows.Forms.TreeNode), CType(resources.GetObject("tvWidgetControls.Nodes3"), System.Windows.Forms.TreeNode), CType(resources.GetObject("tvWidgetControls.Nodes4"), System.Windows.Forms.TreeNode), CType(resources.GetObject("tvWidgetControls.Nodes5"), System.Windows.Forms.TreeNode)})
        Me.tvWidgetControls.ShowNodeToolTips = True
        Me.tvWidgetControls.Sorted = True
        '
        'btnApplyToParamGrid
        '
        resources.ApplyResources(Me.btnApplyToParamGrid, "btnApplyToParamGrid")
        Me.btnApplyToParamGrid.Name = "btnApplyToParamGrid"
        Me.btnApplyToParamGrid.UseVisualStyleBackColor = True
        '
        'txtClassDescription
        '
        resources.ApplyResources(Me.txtClassDescription, "txtClassDescription")
        Me.txtClassDescription.Name = "txtClassDescription"
        Me.txtClassDescription.ReadOnly = True
        '
        'lblDescription
        '
        resources.ApplyResources(Me.lblDescription, "lblDescription")
        Me.lblDescription.Name = "lblDescription"
        '
        'lblWidgetName
        '
        resources.ApplyResources(Me.lblWidgetName, "lblWidgetName")
        Me.lblWidgetName.Name = "lblWidgetName"
        '
        'btnOpenConfigEditor
        '
        resources.ApplyResources(Me.btnOpenConfigEditor, "btnOpenConfigEditor")
        Me.btnOpenConfigEditor.Name = "btnOpenConfigEditor"
        Me.btnOpenConfigEditor.UseVisualStyleBackColor = True
        '
        'groupWidgetParamSetting
        '
        resources.ApplyResources(Me.groupWidgetParamSetting, "groupWidgetParamSetting")
        Me.groupWidgetParamSetting.Controls.Add(Me.FlowLayoutPanel1)
        Me.groupWidgetParamSetting.Controls.Add(Me.gridParams)
        Me.groupWidgetParamSetting.Controls.Add(Me.tvWidgetControls)
        Me.groupWidgetParamSetting.Name = "groupWidgetParamSetting"
        Me.groupWidgetParamSetting.TabStop = False
        '
        'FlowLayoutPanel1
        '
        resources.ApplyResources(Me.FlowLayoutPanel1, "FlowLayoutPanel1")
        Me.FlowLayoutPanel1.Controls.Add(Me.btnOpenWidgetManual)
        Me.FlowLayoutPanel1.Controls.Add(Me.btnOpenConfigEditor)
        Me.FlowLayoutPanel1.Name = "FlowLayoutPanel1"
        '
        'btnOpenWidgetManual
        '
        resources.ApplyResources(Me.btnOpenWidgetManual, "btnOpenWidgetManual")
        Me.btnOpenWidgetManual.Name = "btnOpenWidgetManual"
        Me.btnOpenWidgetManual.UseVisualStyleBackColor = True
        '
        'gridParams
        '
        Me.gridParams.AllowSelection = CType(((Syncfusion.Windows.Forms.Grid.GridSelectionFlags.Row Or Syncfusion.Windows.Forms.Grid.GridSelectionFlags.Multiple) Or Syncfusion.Windows.Forms.Grid.GridSelectionFlags.AlphaBlend), Syncfusion.Windows.Forms.Grid.GridSelectionFlags)
        resources.ApplyResources(Me.gridParams, "gridParams")
        GridBaseStyle1.Name = "Row Header"
        GridBaseStyle1.StyleInfo.BaseStyle = "Header"
        GridBaseStyle1.StyleInfo.HorizontalAlignment = Syncfusion.Windows.Forms.Grid.GridHorizontalAlignment.Left
        GridBaseStyle1.StyleInfo.Interior = New Syncfusion.Drawing.BrushInfo(Syncfusion.Drawing.GradientStyle.Horizontal, System.Drawing.Color.FromArgb(CType(CType(203, Byte), Integer), CType(CType(199, Byte), Integer), CType(CType(184, Byte), Integer)), System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(216, Byte), Integer)))
        GridBaseStyle2.Name = "Column Header"
        GridBaseStyle2.StyleInfo.BaseStyle = "Header"
        GridBaseStyle2.StyleInfo.HorizontalAlignment = Syncfusion.Windows.Forms.Grid.GridHorizontalAlignment.Center
        GridBaseStyle3.Name = "Standard"
        GridBaseStyle3.StyleInfo.Font.Facename = "Tahoma"
        GridBaseStyle3.StyleInfo.Interior = New Syncfusion.Drawing.BrushInfo(System.Drawing.SystemColors.Window)
        GridBaseStyle4.Name = "Header"
        GridBaseStyle4.StyleInfo.Borders.Bottom = New Syncfusion.Windows.Forms.Grid.GridBorder(Syncfusion.Windows.Forms.Grid.GridBorderStyle.None)
        GridBaseStyle4.StyleInfo.Borders.Left = New Syncfusion.Windows.Forms.Grid.GridBorder(Syncfusion.Windows.Forms.Grid.GridBorderStyle.None)
        GridBaseStyle4.StyleInfo.Borders.Right = New Syncfusion.Windows.Forms.Grid.GridBorder(Syncfusion.Windows.Forms.Grid.GridBorderStyle.None)
        GridBaseStyle4.StyleInfo.Borders.Top = New Syncfusion.Windows.Forms.Grid.GridBorder(Syncfusion.Windows.Forms.Grid.GridBorderStyle.None)
        GridBaseStyle4.StyleInfo.CellType = "Header"
        GridBaseStyle4.StyleInfo.Font.Bold = True
        GridBaseStyle4.StyleInfo.Interior = New Syncfusion.Drawing.BrushInfo(Syncfusion.Drawing.GradientStyle.Vertical, System.Drawing.Color.FromArgb(CType(CType(203, Byte), Integer), CType(CType(199, Byte), Integer), CType(CType(184, Byte), Integer)), System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(216, Byte), Integer)))
        GridBaseStyle4.StyleInfo.VerticalAlignment = Syncfusion.Windows.Forms.Grid.GridVerticalAlignment.Middle
        Me.gridParams.BaseStylesMap.AddRange(New Syncfusion.Windows.Forms.Grid.GridBaseStyle() {GridBaseStyle1, GridBaseStyle2, GridBaseStyle3, GridBaseStyle4})
        Me.gridParams.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.gridParams.ColCount = 2
        Me.gridParams.ColWidthEntries.AddRange(New Syncfusion.Windows.Forms.Grid.GridColWidth() {New Syncfusion.Windows.Forms.Grid.GridColWidth(0, 35), New Syncfusion.Windows.Forms.Grid.GridColWidth(1, 163), New Syncfusion.Windows.Forms.Grid.GridColWidth(2, 287)})
        Me.gridParams.ControllerOptions = CType((((Syncfusion.Windows.Forms.Grid.GridControllerOptions.ClickCells Or Syncfusion.Windows.Forms.Grid.GridControllerOptions.OleDataSource) Or Syncfusion.Windows.Forms.Grid.GridControllerOptions.ResizeCells) Or Syncfusion.Windows.Forms.Grid.GridControllerOptions.DragColumnHeader), Syncfusion.Windows.Forms.Grid.GridControllerOptions)
        Me.gridParams.DefaultRowHeight = 22
        Me.gridParams.ForeColor = System.Drawing.SystemColors.ControlText
        Me.gridParams.GridVisualStyles = Syncfusion.Windows.Forms.GridVisualStyles.Office2007Blue
        Me.gridParams.IsSpreadsheetFillSeries = False
        Me.gridParams.Name = "gridParams"
        Me.gridParams.NumberedColHeaders = False
        GridRangeStyle1.Range = Syncfusion.Windows.Forms.Grid.GridRangeInfo.Table()
        GridRangeStyle1.StyleInfo.Font.Bold = False
        GridRangeStyle1.StyleInfo.Font.Facename = "Verdana"
        GridRangeStyle1.StyleInfo.Font.Italic = False
        GridRangeStyle1.StyleInfo.Font.Size = 8.25!
        GridRangeStyle1.StyleInfo.Font.Strikeout = False
        GridRangeStyle1.StyleInfo.Font.Underline = False
        GridRangeStyle1.StyleInfo.Font.Unit = System.Drawing.GraphicsUnit.Point
        GridRangeStyle2.Range = Syncfusion.Windows.Forms.Grid.GridRangeInfo.Cell(0, 1)
        GridRangeStyle2.StyleInfo.Text = "Option"
        GridRangeStyle3.Range = Syncfusion.Windows.Forms.Grid.GridRangeInfo.Cell(0, 2)
        GridRangeStyle3.StyleInfo.Text = "Value"
        Me.gridParams.RangeStyles.AddRange(New Syncfusion.Windows.Forms.Grid.GridRangeStyle() {GridRangeStyle1, GridRangeStyle2, GridRangeStyle3})
        Me.gridParams.RowCount = 2
        Me.gridParams.RowHeightEntries.AddRange(New Syncfusion.Windows.Forms.Grid.GridRowHeight() {New Syncfusion.Windows.Forms.Grid.GridRowHeight(0, 21)})
        Me.gridParams.SerializeCellsBehavior = CType(2, Syncfusion.Windows.Forms.Grid.GridSerializeCellsBehavior)
        Me.gridParams.SmartSizeBox = False
        Me.gridParams.SpreadsheetLikeSelection = False
        Me.gridParams.ThemesEnabled = True
        '
        'WidgetInfoEditorFormToolTip
        '
        Me.WidgetInfoEditorFormToolTip.AutoPopDelay = 9000
        Me.WidgetInfoEditorFormToolTip.InitialDelay = 500
        Me.WidgetInfoEditorFormToolTip.IsBalloon = True
        Me.WidgetInfoEditorFormToolTip.ReshowDelay = 100
        '
        'tmrInit
        '
        Me.tmrInit.Interval = 400
        '
        'ucWidgetInfoEditor
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.groupWidgetParamSetting)
        Me.Controls.Add(Me.groupWidgetSelection)
        Me.Name = "ucWidgetInfoEditor"
        Me.groupWidgetSelection.ResumeLayout(False)
        Me.groupWidgetSelection.PerformLayout()
        CType(Me.picWidgetIcon, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboWidgetList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.groupWidgetParamSetting.ResumeLayout(False)
        Me.FlowLayoutPanel1.ResumeLayout(False)
        CType(Me.gridParams, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents groupWidgetSelection As System.Windows.Forms.GroupBox
    Friend WithEvents lblWidgetName As System.Windows.Forms.Label
    Friend WithEvents groupWidgetParamSetting As System.Windows.Forms.GroupBox
    Friend WithEvents gridParams As Syncfusion.Windows.Forms.Grid.GridControl
    Friend WithEvents txtClassDescription As System.Windows.Forms.TextBox
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents btnApplyToParamGrid As System.Windows.Forms.Button
    Friend WithEvents FileDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents btnOpenConfigEditor As System.Windows.Forms.Button
    Friend WithEvents WidgetInfoEditorFormToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents tvWidgetControls As System.Windows.Forms.TreeView
    Friend WithEvents cboWidgetList As Syncfusion.Windows.Forms.Tools.ComboDropDown
    Friend WithEvents picWidgetIcon As System.Windows.Forms.PictureBox
    Friend WithEvents btnOpenWidgetManual As System.Windows.Forms.Button
    Friend WithEvents FlowLayoutPanel1 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents tmrInit As System.Windows.Forms.Timer

End Class
End Namespace
