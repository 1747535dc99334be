Imports System.Reflection
Imports minoFen
Imports wizDeepClickEditor
Imports WType = wizDeepClickEditor.ucWidgetInfoEditor.EnumWidgetControlType

' The widget editor from the program's start (frmMain) on a Widgets folder made in a temp folder.
Public Class WidgetEditorTests
    Implements IDisposable

    ''' <summary>
    ''' Each test gets its own temp root, because xUnit builds a new instance per test; the GUID in
    ''' "N" form is 32 hex digits with no hyphens, so parallel runs never share folders, and Dispose
    ''' deletes the whole tree.
    ''' </summary>
    Private ReadOnly root As String = Path.Combine(Path.GetTempPath(), "wet" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' frmMain is given this path; Open writes the starting widget here, and tests read it back to
    ''' see what OK wrote or to confirm a refused OK left it unchanged.
    ''' </summary>
    Private ReadOnly infoFile As String = Path.Combine(root, "widget.xml")
    ''' <summary>
    ''' The folder of the DemoAsm assembly also holds the icon, manual and editor script named in
    ''' DemoXml, and the relative-path checks resolve against it.
    ''' </summary>
    Private ReadOnly demoFolder As String = Path.Combine(root, "Widgets", "DemoAsm")
    ''' <summary>
    ''' The form is kept in a field so Dispose can release it even when an assertion fails halfway
    ''' through a test.
    ''' </summary>
    Private form As frmMain

    ''' <summary>
    ''' Clock declares eight InitParamInfos, which is why the grid is expected to have eight rows.
    ''' Align's choice list has uneven spaces so trimming can be checked. Data and More are both xml
    ''' URLs in different case, and More's default is the one-character "x". Movie has no
    ''' DefaultValue. Empty has no parameters and targets PopUpWidgetOnly. In VB, "\n" inside these
    ''' strings is a literal backslash and n, not a line break.
    ''' </summary>
    Private Const DemoXml As String = "<WidgetAssemblyInfo><AssemblyName>DemoAsm</AssemblyName><WidgetClasses>
<WidgetClassInfo><FullClassName>Demo.Clock</FullClassName><Title>Clock</Title><Description>Shows\nthe time</Description>
 <IconFile>clock.png</IconFile><WidgetConfigEditorFile>editor.sh</WidgetConfigEditorFile><ManualFile>manual.txt</ManualFile><InitParamInfos>
 <InitParamInfo><Name>Back</Name><Title>Background</Title><DefaultValue>Red</DefaultValue><ParamType>Color</ParamType></InitParamInfo>
 <InitParamInfo><Name>Align</Name><Title>Alignment</Title><DefaultValue>Center</DefaultValue><ParamType>Enum</ParamType><ParamTypeData>Left, Center ,Right</ParamTypeData></InitParamInfo>
 <InitParamInfo><Name>Show</Name><Title>Visible</Title><DefaultValue>True</DefaultValue><ParamType>Boolean</ParamType></InitParamInfo>
 <InitParamInfo><Name>Data</Name><Title>Data file</Title><DefaultValue>/data/a.xml</DefaultValue><ParamType>URL</ParamType><ParamTypeData>xml</ParamTypeData></InitParamInfo>
 <InitParamInfo><Name>More</Name><Title>More data</Title><DefaultValue>x</DefaultValue><ParamType>URL</ParamType><ParamTypeData>XML</ParamTypeData></InitParamInfo>
 <InitParamInfo><Name>Pic</Name><Title>Picture</Title><DefaultValue>/p.png</DefaultValue><ParamType>URL</ParamType><ParamTypeData>image</ParamTypeData></InitParamInfo>
 <InitParamInfo><Name>Movie</Name><Title>Movie</Title><ParamType>URL</ParamType><ParamTypeData>Video</ParamTypeData></InitParamInfo>
 <InitParamInfo><Name>Caption</Name><Title>Caption</Title><DefaultValue>hello</DefaultValue><ParamType>String</ParamType></InitParamInfo>
</InitParamInfos></WidgetClassInfo>
<WidgetClassInfo><FullClassName>Demo.Empty</FullClassName><Title>Empty</Title><Target>PopUpWidgetOnly</Target></WidgetClassInfo>
</WidgetClasses></WidgetAssemblyInfo>"
    ''' <summary>
    ''' Note targets WidgetControlOnly, so the PopUpWidgetOnly filter drops it, just as
    ''' WidgetControlOnly drops Empty; Clock has no Target and stays in every filter.
    ''' </summary>
    Private Const OtherXml As String = "<WidgetAssemblyInfo><AssemblyName>OtherAsm</AssemblyName><WidgetClasses>
<WidgetClassInfo><FullClassName>Other.Note</FullClassName><Title>Note</Title><Description>A\nnote</Description><Target>WidgetControlOnly</Target></WidgetClassInfo>
</WidgetClasses></WidgetAssemblyInfo>"

    Public Sub New()
        ' Three assembly folders are created, but NoInfoFile gets no WidgetAssemblyInfo.xml, so
        ' the tree is expected to list only DemoAsm and OtherAsm.
        Directory.CreateDirectory(demoFolder)
        Directory.CreateDirectory(Path.Combine(root, "Widgets", "OtherAsm"))
        Directory.CreateDirectory(Path.Combine(root, "Widgets", "NoInfoFile"))
        File.WriteAllText(Path.Combine(demoFolder, "WidgetAssemblyInfo.xml"), DemoXml)
        File.WriteAllText(Path.Combine(root, "Widgets", "OtherAsm", "WidgetAssemblyInfo.xml"), OtherXml)
        ' A single blue pixel at (3,3) marks this icon, so a test can tell the loaded picture is
        ' this file and not a default image.
        Using icon As New Bitmap(32, 32)
            icon.SetPixel(3, 3, Color.Blue)
            icon.Save(Path.Combine(demoFolder, "clock.png"), Imaging.ImageFormat.Png)
        End Using
        File.WriteAllText(Path.Combine(demoFolder, "manual.txt"), "manual")
        ' The script writes each argument it receives on its own line into args.txt; printf
        ' expands the literal \n, and vbLf keeps Unix line ends so the shebang line works.
        File.WriteAllText(Path.Combine(demoFolder, "editor.sh"), "#!/bin/sh" & vbLf & "printf '%s\n' ""$@"" > """ & Path.Combine(root, "args.txt") & """" & vbLf)
        ' The test waits for chmod to finish so the script is executable before any test can start
        ' it; this requires a host with chmod and sh.
        Process.Start("chmod", "+x " & Path.Combine(demoFolder, "editor.sh")).WaitForExit()
        ' The shared WidgetManager is pointed at the temp Widgets folder before any form is
        ' created, because Open builds frmMain later.
        Helpers.HelperModule.WidgetManager = New Widgets.WidgetManager(Path.Combine(root, "Widgets"))
        ' These are shared user settings, so each test resets them: an empty ContentsBasePath
        ' means no contents folder unless the test sets one.
        My.MySettings.Default.ContentsBasePath = ""
        My.MySettings.Default.DoNotShowRelativePathWarningDialog = False
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' form stays Nothing when a test fails before Open, hence the check; the recursive delete
        ' also removes args.txt and any copied files.
        If form IsNot Nothing Then form.Dispose()
        Directory.Delete(root, True)
    End Sub

    ' Opens the main form as the start does and waits for the editor's WidgetInfoLoaded.
    Private Function Open(ByVal info As dzWidgetInfo, Optional ByVal type As WType = WType.All) As ucWidgetInfoEditor
        ' When info is Nothing no file is written, so frmMain gets whatever already exists at
        ' infoFile, possibly nothing.
        If info IsNot Nothing Then File.WriteAllText(infoFile, info.ToXML())
        form = New frmMain(infoFile)
        ' The filter is set before the form is shown and pumped, so it is already in place when
        ' the tree is filled.
        form.WidgetEditor.WidgetControlType = type
        Dim loaded As Boolean = False
        ' The handler is attached before Show so a WidgetInfoLoaded raised during the first
        ' message processing is not missed.
        AddHandler form.WidgetEditor.WidgetInfoLoaded, Sub(s, e) loaded = True
        form.Show()
        Pump(Function() loaded)
        Return form.WidgetEditor
    End Function

    ''' <summary>
    ''' Pump polls done with DoEvents for up to ten seconds of wall-clock time, then asserts done,
    ''' so a timeout fails the test instead of hanging it.
    ''' </summary>
    Private Shared Sub Pump(ByVal done As Func(Of Boolean))
        Dim t As Date = Now
        While Not done() AndAlso (Now - t).TotalSeconds < 10
            Application.DoEvents()
        End While
        Assert.True(done())
    End Sub

    Private Shared Function Clock(ParamArray values() As String) As dzWidgetInfo
        Dim info As New dzWidgetInfo With {.AssemblyName = "DemoAsm", .FullClassName = "Demo.Clock"}
        ' Values are read in name/value pairs. For example, Clock("Align", "Right", "Gone", "x")
        ' adds Align=Right and Gone=x, while Clock() adds none, so every row falls back to its
        ' default.
        For i As Integer = 0 To values.Length - 1 Step 2
            info.Parameters.Add(New Parameter With {.Name = values(i), .Value = values(i + 1)})
        Next
        Return info
    End Function

    Private Shared Function Leaves(ByVal ed As ucWidgetInfoEditor) As List(Of TreeNode)
        ' Only two levels are flattened: the assembly nodes at the top and their class leaves
        ' below.
        Return ed.tvWidgetControls.Nodes.Cast(Of TreeNode).SelectMany(Function(n) n.Nodes.Cast(Of TreeNode)).ToList()
    End Function

    ''' <summary>
    ''' Hidden reads a private instance field by walking up the base types, since GetField with
    ''' NonPublic does not return private fields declared on a base class. It is used on the message
    ''' box form and on the file dialog.
    ''' </summary>
    Friend Shared Function Hidden(ByVal target As Object, ByVal name As String) As Object
        Dim t As Type = target.GetType()
        While t.GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic) Is Nothing
            t = t.BaseType
        End While
        Return t.GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(target)
    End Function

    ''' <summary>
    ''' CallHidden is the method counterpart of Hidden; the tests use it to raise the controls'
    ''' protected On... event methods as if real input had arrived.
    ''' </summary>
    Private Shared Function CallHidden(ByVal target As Object, ByVal name As String, ParamArray args() As Object) As Object
        Dim t As Type = target.GetType()
        While t.GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic) Is Nothing
            t = t.BaseType
        End While
        Return t.GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(target, args)
    End Function

    ' A click (or double-click) on a leaf, raised through the tree's own event methods.
    Private Shared Sub ClickLeaf(ByVal ed As ucWidgetInfoEditor, ByVal title As String, Optional ByVal doubleClick As Boolean = False)
        ' First throws when no leaf has that text, which fails the test.
        Dim node As TreeNode = Leaves(ed).First(Function(n) n.Text = title)
        If doubleClick Then
            ' OnDoubleClick receives only EventArgs.Empty, so the node has to be made the selected
            ' one first.
            ed.tvWidgetControls.SelectedNode = node
            CallHidden(ed.tvWidgetControls, "OnDoubleClick", EventArgs.Empty)
        Else
            CallHidden(ed.tvWidgetControls, "OnNodeMouseClick", New TreeNodeMouseClickEventArgs(node, MouseButtons.Left, 1, 0, 0))
        End If
    End Sub

    ' Runs action while a timer answers every modal box it opens (closes it, or onBox does);
    ' returns the boxes' captions.
    Friend Shared Function ClosingBoxes(ByVal action As Action, Optional ByVal onBox As Action(Of Form) = Nothing) As List(Of String)
        ' Because HashSet.Add returns False for a form already seen, each modal box is recorded
        ' and answered once, even though the timer keeps ticking while it closes.
        Dim seen As New List(Of String), handled As New HashSet(Of Form)
        ' A Windows Forms timer ticks on the UI thread through the message loop that ShowDialog
        ' pumps, so the tick runs while action is blocked inside a modal box.
        Using tmr As New Timer With {.Interval = 200}
            AddHandler tmr.Tick, Sub()
                                     ' The matches are copied with ToList before closing any box,
                                     ' because closing changes Application.OpenForms during the
                                     ' enumeration.
                                     For Each f As Form In Application.OpenForms.Cast(Of Form).Where(Function(x) x.Modal AndAlso handled.Add(x)).ToList()
                                         seen.Add(f.Text)
                                         If onBox IsNot Nothing Then onBox(f) Else f.Close()
                                     Next
                                 End Sub
            ' The timer starts before action because action blocks until its boxes close; the
            ' Using block disposes it afterwards, so no later tick fires.
            tmr.Start()
            action()
        End Using
        Return seen
    End Function

    Private Shared Function Row(ByVal ed As ucWidgetInfoEditor, ByVal name As String) As Integer
        ' Column 1's Tag holds the parameter name. The search covers rows 1 through RowCount, so
        ' row 0 is never matched.
        Return Enumerable.Range(1, ed.gridParams.RowCount).First(Function(r) CStr(ed.gridParams(r, 1).Tag) = name)
    End Function

    Private Shared Function ParamValue(ByVal info As dzWidgetInfo, ByVal name As String) As String
        Return info.Parameters.First(Function(p) p.Name = name).Value
    End Function

    ' The start shows the saved widget; saved values matched by name, defaults for the rest,
    ' unknown names dropped; the tree is filtered by WidgetControlType; OK writes the file back.
    <Theory>
    <InlineData(WType.All, "Clock,Empty,Note")>
    <InlineData(WType.PopUpWidgetOnly, "Clock,Empty")>
    <InlineData(WType.WidgetControlOnly, "Clock,Note")>
    Public Sub StartShowsSavedWidget(ByVal type As Integer, ByVal expectedLeaves As String)
        ' The saved widget has Align=Right plus Gone, a name Clock does not declare.
        Dim ed As ucWidgetInfoEditor = Open(Clock("Align", "Right", "Gone", "x"), CType(type, WType))

        ' Leaf titles are sorted so the check ignores tree order, while assembly order is asserted
        ' on the next line.
        Assert.Equal(expectedLeaves, String.Join(",", Leaves(ed).Select(Function(n) n.Text).OrderBy(Function(s) s)))
        Assert.Equal("DemoAsm,OtherAsm", String.Join(",", ed.tvWidgetControls.Nodes.Cast(Of TreeNode).Select(Function(n) CStr(n.Tag))))
        Assert.Equal("Clock", ed.cboWidgetList.Text)
        Assert.Equal("Demo.Clock", ed.cboWidgetList.Tag)
        Assert.Equal("Shows\nthe time", ed.txtClassDescription.Text)
        ' ARGB values are compared because Color equality also compares names, and a pixel read
        ' back carries no name.
        Assert.Equal(Color.Blue.ToArgb(), CType(ed.picWidgetIcon.Image, Bitmap).GetPixel(3, 3).ToArgb())
        Assert.True(ed.groupWidgetParamSetting.Enabled)
        ' There are eight rows, one per InitParamInfo, so the unknown Gone parameter adds none.
        Assert.Equal(8, ed.gridParams.RowCount)
        Assert.Equal("Right", ed.gridParams(Row(ed, "Align"), 2).Text)
        Assert.Equal("True", ed.gridParams(Row(ed, "Show"), 2).Text)

        ' OK writes the editor's widget to infoFile, which is then parsed back with LoadFromXML.
        form.btnOK.PerformClick()
        Dim saved As dzWidgetInfo = dzWidgetInfo.LoadFromXML(File.ReadAllText(infoFile))
        Assert.Equal(DialogResult.OK, form.DialogResult)
        Assert.Equal("Demo.Clock", saved.FullClassName)
        Assert.Equal("Right", ParamValue(saved, "Align"))
        Assert.DoesNotContain(saved.Parameters, Function(p) p.Name = "Gone")
    End Sub

    ' A click or double-click on a leaf shows the widget and locks the parameters until Apply;
    ' a class without an icon gets the default one. Only the click turns "\n" into line breaks.
    <Theory>
    <InlineData(False, "Clock", "Shows" & vbCrLf & "the time")>
    <InlineData(True, "Note", "A\nnote")>
    Public Sub PickWidgetInTree(ByVal doubleClick As Boolean, ByVal title As String, ByVal description As String)
        ' An empty dzWidgetInfo names no class, so the combo's Tag starts as "" and Apply is
        ' disabled.
        Dim ed As ucWidgetInfoEditor = Open(New dzWidgetInfo)
        Assert.Equal("", ed.cboWidgetList.Tag)
        Assert.False(ed.btnApplyToParamGrid.Enabled)

        ' The Clock case uses a single click and expects CRLF in its description; the Note case
        ' uses a double-click and keeps the literal backslash-n.
        ClickLeaf(ed, title, doubleClick)

        Assert.Equal(title, ed.cboWidgetList.Text)
        Assert.Equal(description, ed.txtClassDescription.Text)
        Assert.False(ed.groupWidgetParamSetting.Enabled)
        Assert.True(ed.btnApplyToParamGrid.Enabled)
        Assert.NotNull(ed.picWidgetIcon.Image)
    End Sub

    ' Apply on an empty grid fills it from InitParamInfos and shows the file buttons.
    <Fact>
    Public Sub ApplyFillsParameterGrid()
        Dim ed As ucWidgetInfoEditor = Open(New dzWidgetInfo)
        ' If WidgetInfoChanged is never raised, changed stays Nothing and reading FullClassName
        ' below fails the test.
        Dim changed As minoFen.WidgetClassInfo = Nothing
        AddHandler ed.WidgetInfoChanged, Sub(s, e) changed = e.Widget
        ClickLeaf(ed, "Clock")

        ed.btnApplyToParamGrid.PerformClick()

        Assert.Equal("Demo.Clock", changed.FullClassName)
        Assert.True(ed.groupWidgetParamSetting.Enabled)
        Assert.True(ed.btnOpenConfigEditor.Visible)
        Assert.True(ed.btnOpenWidgetManual.Visible)
        Assert.Equal(8, ed.gridParams.RowCount)
        Assert.Equal("Alignment", ed.gridParams(Row(ed, "Align"), 1).Text)
        Assert.False(ed.gridParams(Row(ed, "Align"), 1).Enabled)
        Assert.Equal("Center", ed.gridParams(Row(ed, "Align"), 2).Text)
        ' "Left, Center ,Right" is expected to be split on commas and trimmed.
        Assert.Equal({"Left", "Center", "Right"}, ed.gridParams(Row(ed, "Align"), 2).ChoiceList.Cast(Of String))
        Assert.Equal({"True", "False"}, ed.gridParams(Row(ed, "Show"), 2).ChoiceList.Cast(Of String))
        Assert.Equal("ColorEdit", ed.gridParams(Row(ed, "Back"), 2).CellType)
        Assert.Equal("ButtonEditCell", ed.gridParams(Row(ed, "Data"), 2).CellType)
        ' The button text is read through ButtonEditStyleProperties wrapped around the cell.
        Assert.Equal("...", New ButtonEditCell.ButtonEditStyleProperties(ed.gridParams(Row(ed, "Data"), 2)).ButtonEditInfo.Text)
    End Sub

    ' Read back: colours as "R,G,B" with White when the text is no colour, values trimmed.
    <Theory>
    <InlineData("Blue", "0,0,255")>
    <InlineData("10, 20, 30", "10,20,30")>
    <InlineData("no colour", "255,255,255")>
    Public Sub ReadBackWidgetInfos(ByVal colour As String, ByVal expected As String)
        ' With no saved parameters every row holds its default, so Align reads back as Center.
        Dim ed As ucWidgetInfoEditor = Open(Clock())
        ed.gridParams(Row(ed, "Back"), 2).Text = colour
        ed.gridParams(Row(ed, "Caption"), 2).Text = "  spaced  "

        ' WidgetInfos builds a dzWidgetInfo from the grid. "Blue" becomes 0,0,255, "10, 20, 30"
        ' loses its spaces, and "no colour" falls back to 255,255,255.
        Dim info As dzWidgetInfo = ed.WidgetInfos

        Assert.Equal(expected, ParamValue(info, "Back"))
        Assert.Equal("spaced", ParamValue(info, "Caption"))
        Assert.Equal("Center", ParamValue(info, "Align"))
    End Sub

    ' CheckWidgetSelection refuses no widget, and a changed widget not applied: OK shows a message
    ' and writes nothing; after Apply the same OK goes through. Cancel closes and writes nothing.
    <Theory>
    <InlineData(False)>
    <InlineData(True)>
    Public Sub OkRefusedWithoutAppliedWidget(ByVal changedNotApplied As Boolean)
        Dim ed As ucWidgetInfoEditor = Open(New dzWidgetInfo)
        If changedNotApplied Then ClickLeaf(ed, "Clock")
        ' The file is captured now so both the refused OK and the Cancel path can be checked for
        ' leaving it untouched.
        Dim before As String = File.ReadAllText(infoFile)

        Dim message As String = Nothing
        Dim boxes As List(Of String) = ClosingBoxes(Sub() form.btnOK.PerformClick(), Sub(f)
                                                                                         ' The message text is read from the box form's
                                                                                         ' private msgbox_text field before the box is
                                                                                         ' closed.
                                                                                         message = CStr(Hidden(f, "msgbox_text"))
                                                                                         f.Close()
                                                                                     End Sub)

        ' Exactly one box with the TEXT_Confirm caption is expected from the refused OK.
        Assert.Equal({My.Resources.Resources.TEXT_Confirm}, boxes)
        Assert.Equal(If(changedNotApplied, My.Resources.WidgetEditorResources.Msg_WidgetSelectionChanged, My.Resources.Resources.MSG_WidgetNotSelected), message)
        Assert.Equal(before, File.ReadAllText(infoFile))
        ' A refused OK leaves the form open.
        Assert.True(form.Visible)
        If changedNotApplied Then
            ' After Apply, the same OK is expected to write Demo.Clock without being refused.
            ed.btnApplyToParamGrid.PerformClick()
            form.btnOK.PerformClick()
            Assert.Equal("Demo.Clock", dzWidgetInfo.LoadFromXML(File.ReadAllText(infoFile)).FullClassName)
        Else
            form.btnCancel.PerformClick()
            Assert.False(form.Visible)
            Assert.Equal(before, File.ReadAllText(infoFile))
        End If
    End Sub

    ' The URL cell's "..." button, clicked on the grid, opens the file dialog (filter by
    ' ParamTypeData); the file picked there is stored relative inside the contents folder, copied
    ' under Widgets\<class> after the confirmation when outside it, kept as is without a contents folder.
    <Theory>
    <InlineData(True, "Pic", "*.png", "contents/img/a.png", "/img/a.png")>
    <InlineData(True, "Movie", "*.mp4", "outside/b.png", "/Widgets/Demo.Clock/b.png")>
    <InlineData(False, "Pic", "*.png", "outside/b.png", "")>
    Public Sub UrlButtonStoresPickedFile(ByVal useContents As Boolean, ByVal param As String, ByVal filterPart As String, ByVal source As String, ByVal expected As String)
        ' The contents folder exists in every case; source is either under contents/img or outside
        ' it.
        Dim contents As String = Path.Combine(root, "contents")
        Dim sourceFile As String = Path.Combine(root, source)
        Directory.CreateDirectory(contents)
        Directory.CreateDirectory(Path.GetDirectoryName(sourceFile))
        File.WriteAllText(sourceFile, "x")
        ' Without this line ContentsBasePath stays empty from the constructor, which is the case
        ' where the picked path is kept as is.
        If useContents Then My.MySettings.Default.ContentsBasePath = contents
        Dim ed As ucWidgetInfoEditor = Open(Clock())
        Dim r As Integer = Row(ed, param)
        ' CellRect gives the value cell's rectangle; the click point sits 4 pixels inside the
        ' right edge at mid-height, where the test expects the "..." button to be.
        Dim cell As Rectangle = CType(CallHidden(ed.gridParams, "CellRect", r, 2), Rectangle)
        Dim at As New MouseEventArgs(MouseButtons.Left, 1, cell.Right - 4, cell.Top + cell.Height \ 2, 0)

        Dim boxes As List(Of String) = ClosingBoxes(
            Sub()
                ' A down and then an up at the same point make a real click, and the file dialog
                ' opens modally from it.
                CallHidden(ed.gridParams, "OnMouseDown", at)
                CallHidden(ed.gridParams, "OnMouseUp", at)
            End Sub,
            Sub(f)
                ' The confirmation is accepted with its OK button; any other modal box is treated
                ' as the file dialog.
                If TypeOf f Is frmConfirmCopyFileToContentBaseFolder Then
                    CType(f, frmConfirmCopyFileToContentBaseFolder).btnOK.PerformClick()
                Else
                    ' The dialog is driven through its private file-name box and open button, so
                    ' the chosen path is entered as a user would type it.
                    CType(Hidden(ed.FileDialog, "fileNameComboBox"), ComboBox).Text = sourceFile
                    CType(Hidden(ed.FileDialog, "openSaveButton"), Button).PerformClick()
                End If
            End Sub)

        Assert.Contains(filterPart, ed.FileDialog.Filter)
        ' An expected value of "" marks the case with no contents folder, where the full source
        ' path is kept.
        Assert.Equal(If(expected = "", sourceFile, expected), ed.gridParams(r, 2).Text)
        ' Only the Movie case picks a file outside the contents folder, so it alone adds the copy
        ' confirmation as a second box.
        Assert.Equal(If(param = "Movie", 2, 1), boxes.Count)
        If param = "Movie" Then Assert.True(File.Exists(Path.Combine(contents, "Widgets", "Demo.Clock", "b.png")))
    End Sub

    ' The config editor button starts the widget's editor with /ContentsBasePath and only the
    ' xml URL parameters longer than one character, as full paths in the contents folder.
    <Fact>
    Public Sub ConfigEditorGetsArguments()
        ' The contents folder is only used to build the expected arguments and is never created
        ' here.
        Dim contents As String = Path.Combine(root, "contents")
        My.MySettings.Default.ContentsBasePath = contents
        Dim ed As ucWidgetInfoEditor = Open(New dzWidgetInfo)
        ClickLeaf(ed, "Clock")
        ed.btnApplyToParamGrid.PerformClick()

        ed.btnOpenConfigEditor.PerformClick()

        ' The script runs as a separate process, so the test waits until args.txt exists and ends
        ' with a line feed, meaning its last line has been written.
        Pump(Function() File.Exists(Path.Combine(root, "args.txt")) AndAlso File.ReadAllText(Path.Combine(root, "args.txt")).EndsWith(vbLf))
        ' Data's default "/data/a.xml" becomes contents/data/a.xml, while More (whose default "x"
        ' has one character) and Pic (an image URL) are absent.
        Assert.Equal({"/ContentsBasePath:" & contents, "/Data:" & Path.Combine(contents, "data", "a.xml")}, File.ReadAllLines(Path.Combine(root, "args.txt")))
    End Sub
End Class
