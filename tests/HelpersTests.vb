Imports System.Threading
Imports O2S.Components.PDFView4NET
Imports O2S.Components.PDFView4NET.Annotations
Imports minoFen
Imports Helpers

' Templates, URL check, PDF link buttons, command auto-complete, annotation mover,
' history lists, search parameters, editor defaults and the related programs.
Public Class HelpersTests

    Private Shared Function Text(ByVal name As String) As String
        ' ResourceManager.GetString returns Nothing for a name that has no resource.
        Return My.Resources.Resources.ResourceManager.GetString(name)
    End Function

    Private Shared Function Names(ByVal nodes As TreeNodeCollection) As String()
        ' CStr(Nothing) gives "", so a node without a Tag reads as "Pages=".
        Return nodes.Cast(Of TreeNode).Select(Function(n) n.Text & "=" & CStr(n.Tag)).ToArray()
    End Function

    <Fact>
    Public Sub Templates_LoadAndFillTree()
        ' Both template sets are loaded before the tree is filled. SecondTemplates is only checked
        ' after the tree is disposed.
        HelperModule.LoadTemplates()
        HelperModule.LoadSecondTemplates()
        Using tree As New TreeView
            HelperModule.FillTemplateTree(HelperModule.Templates, tree, True)
            Assert.Equal({"Pages=", "Buttons="}, Names(tree.Nodes))
            Assert.Equal({"Blank page=page-blank", "Title page=page-title"}, Names(tree.Nodes(0).Nodes))
            Assert.Equal("A page with a title", tree.Nodes(0).Nodes(1).ToolTipText)
            Assert.Equal(3, tree.Nodes(1).Nodes(0).ImageIndex)
            Assert.True(tree.Nodes(1).IsExpanded)
        End Using
        Assert.Equal(2, HelperModule.SecondTemplates.dcTemplateCategories.Count)
    End Sub

    ' LoadTemplates/LoadSecondTemplates read the shipped resource, so their MsgBox branch can't be
    ' reached from here; this shows what it catches: a missing resource reads as "", and
    ' LoadFromXML throws on bad XML.
    <Theory>
    <InlineData("")>
    <InlineData("<dcTemplateInfo><dcTemplateCategories>")>
    Public Sub Templates_BadXmlThrowsForTheMessage(ByVal xml As String)
        Assert.Equal("", HelperModule.ReadResourceText("missing.xml"))
        Assert.Throws(Of InvalidOperationException)(Function() dcTemplateInfo.LoadFromXML(xml))
    End Sub

    <Theory>
    <InlineData("ab", False, "ERROR_TooShortURL")>
    <InlineData("WWW.example.com", True, Nothing)>
    <InlineData("?page=2", True, Nothing)>
    <InlineData("%3Fpage=2", True, Nothing)>
    <InlineData("\share\doc.pdf", True, Nothing)>
    <InlineData("#top", True, Nothing)>
    <InlineData("docs/page.htm", False, "ERROR_RelativeURLInvalid")>
    <InlineData("http://exa mple.com:x/", False, "ERROR_GeneralURLFormatError")>
    Public Sub UrlCheck(ByVal url As String, ByVal valid As Boolean, ByVal message As String)
        Dim result As UrlCheckResult = HelperModule.CheckUrl(url)
        Assert.Equal(valid, result.IsValid)
        ' StartsWith allows the message to carry more after the resource text. A valid URL must
        ' give an empty message, not Nothing.
        If message Is Nothing Then Assert.Equal("", result.Message) Else Assert.StartsWith(Text(message), result.Message)
    End Sub

    ''' <summary>
    ''' Stores the link info as encoded XML in Contents. The Author is what the renumbering test
    ''' uses to tell its own buttons from others.
    ''' </summary>
    Private Shared Function Link(ByVal author As String, ByVal type As dcLinkButtonInfo.EnumLinkType, ByVal target As String) As PDFRectangleAnnotation
        Return New PDFRectangleAnnotation With {.Author = author, .Contents = TextEncoder.Encode(New dcLinkButtonInfo With {.LinkType = type, .Target = target}.ToXML())}
    End Function

    ''' <summary>
    ''' Each array passed in becomes one page, and its annotations keep their order.
    ''' </summary>
    Private Shared Function Document(ParamArray pages As PDFAnnotation()()) As PDFDocument
        Dim doc As New PDFDocument
        For Each items As PDFAnnotation() In pages
            Dim page As New PDFPage
            page.Annotations.AddRange(items)
            doc.Pages.Add(page)
        Next
        Return doc
    End Function

    <Fact>
    Public Sub LinkButtons_RenumberInternalTargetsInRange()
        Const code As String = "deepClickCode"
        Dim internal = dcLinkButtonInfo.EnumLinkType.Internal
        Dim doc = Document({Link(code, internal, "page:3"), Link(code, internal, "page:6"), Link("someone", internal, "page:4"), New PDFAnnotation},
                           {Link(code, internal, "page:5"), Link(code, dcLinkButtonInfo.EnumLinkType.External, "http://example.com/page:4"), Link(code, internal, "page:2")})
        ' With range 3 to 5 and shift 2, only Internal links whose author is "deepClickCode" move.
        ' Traced: page:3 becomes 5 and page:5 becomes 7. page:6 lies above the range and page:2
        ' below it, so both stay. The link by "someone" stays page:4, and so does the External URL
        ' that merely contains "page:4".
        HelperModule.RenumberLinkButtonPages(doc, 3, 5, 2)
        ' OfType skips the plain PDFAnnotation. The targets are read in page order, then in
        ' annotation order within each page.
        Dim targets = doc.Pages.SelectMany(Function(p) p.Annotations.OfType(Of PDFRectangleAnnotation)).Select(Function(r) dcLinkButtonInfo.LoadFromXML(StringHelper.Decode(r.Contents)).Target)
        Assert.Equal({"page:5", "page:6", "page:4", "page:7", "http://example.com/page:4", "page:2"}, targets)
    End Sub

    <Fact>
    Public Sub LinkButtons_TrimContentsEndingIn20()
        Dim doc = Document({New PDFRectangleAnnotation With {.Contents = "AB20"}, New PDFAnnotation}, {New PDFRectangleAnnotation With {.Contents = "AB21"}})
        HelperModule.TrimContentsEndingIn20(doc)
        ' "AB20" loses only its final character and becomes "AB2". "AB21" does not end in 20 and
        ' stays the same.
        Assert.Equal({"AB2", "AB21"}, doc.Pages.SelectMany(Function(p) p.Annotations.OfType(Of PDFRectangleAnnotation)).Select(Function(r) r.Contents))
    End Sub

    <Fact>
    Public Sub CommandAutoComplete_LoadsShippedList()
        HelperModule.LoadCommandAutoComplete()
        ' Assert.Equal on sequences also checks the order of the shipped list.
        Assert.Equal({"page:", "http://", "mailto:"}, HelperModule.GetCommandAutoCompleteStrings().Cast(Of String))
    End Sub

    <Theory>
    <InlineData("Left", 5.0, 20.0, 45.0, 60.0)>
    <InlineData("Right", 15.0, 20.0, 55.0, 60.0)>
    <InlineData("Up", 10.0, 25.0, 50.0, 65.0)>
    <InlineData("Down", 10.0, 15.0, 50.0, 55.0)>
    Public Sub AnnotationMover_Moves(ByVal direction As String, ByVal llx As Double, ByVal lly As Double, ByVal urx As Double, ByVal ury As Double)
        Dim annotation As PDFAnnotation = New PDFRectangleAnnotation With {.PDFRectangle = New PDFRectangle(10, 20, 50, 60)}
        Dim mover = AnnotationTools.AnnotationMover.GetInstance()
        ' Each move is also called with Nothing, which must not throw. Only the real annotation is
        ' checked afterwards.
        For Each target As PDFAnnotation In {annotation, Nothing}
            Select Case direction
                Case "Left" : mover.MoveLeft(target, 5)
                Case "Right" : mover.MoveRight(target, 5)
                Case "Up" : mover.MoveUp(target, 5)
                Case "Down" : mover.MoveDown(target, 5)
            End Select
        Next
        ' Starting from (10,20)-(50,60) and moving by 5: Left subtracts 5 from both x values,
        ' giving 5 and 45. Up adds 5 to both y values, giving 25 and 65.
        Assert.Equal({llx, lly, urx, ury}, {annotation.PDFRectangle.LLX, annotation.PDFRectangle.LLY, annotation.PDFRectangle.URX, annotation.PDFRectangle.URY})
    End Sub

    ' Folders: "a", "A" (a second folder differing in case), "b", "c"; plus a missing one.
    Private Shared Function HistoryLines(ByVal root As String) As String()
        For Each name In {"a", "A", "b", "c"}
            Directory.CreateDirectory(Path.Combine(root, name))
        Next
        ' Index 0 is "a", 1 is the missing folder, 2 is "A", 3 is empty, 4 is "b" padded with
        ' spaces, and 5 is "c".
        Return {Path.Combine(root, "a"), Path.Combine(root, "missing"), Path.Combine(root, "A"), "", "  " & Path.Combine(root, "b") & " ", Path.Combine(root, "c")}
    End Function

    <Fact>
    Public Sub RecentPathsHistory_LoadAndSave()
        Dim root = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Dim file = Path.Combine(root, "history.txt")
        Dim lines = HistoryLines(root)
        IO.File.WriteAllLines(file, lines)
        ' With MaxCount 2, the missing folder, the empty line and "A" are dropped and the padded
        ' line is trimmed. Of what remains, only the last two, b and c, are kept.
        Dim history As New History.RecentPathsHistory(file) With {.MaxCount = 2}
        history.Load()
        Assert.Equal({lines(4).Trim(), lines(5)}, history.Items)
        ' Load rewrites the file with the filtered list.
        Assert.Equal(history.Items, IO.File.ReadAllLines(file))
        history.Items.AddRange({"x", "y", "z"})
        history.Save()
        ' Adding x, y and z and saving still keeps only the last two entries.
        Assert.Equal({"y", "z"}, IO.File.ReadAllLines(file))
        Dim none As New History.RecentPathsHistory(Path.Combine(root, "none.txt"))
        none.Load()
        ' A file that does not exist loads as an empty list without throwing.
        Assert.Empty(none.Items)
        Directory.Delete(root, True)
    End Sub

    ' RecentFolders uses its fixed file under ApplicationData (~/.config here): the test writes
    ' that real file and puts back what was there before.
    <Fact>
    Public Sub RecentFolders_Load()
        Dim root = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Dim file = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), aXe.aVe.brq(14612))
        ' The real file's bytes are saved so that Finally can restore them, or delete the file if
        ' there was none.
        Dim saved As Byte() = If(IO.File.Exists(file), IO.File.ReadAllBytes(file), Nothing)
        Directory.CreateDirectory(Path.GetDirectoryName(file))
        Try
            Dim lines = HistoryLines(root)
            IO.File.WriteAllLines(file, lines)
            History.RecentFolders.Load()
            ' This list has no limit of two and keeps a, b and c. The missing folder, the empty
            ' line and "A" after "a" are not kept.
            Assert.Equal({lines(0), lines(4).Trim(), lines(5)}, History.RecentFolders.Folders)
            Assert.Equal(History.RecentFolders.Folders, IO.File.ReadAllLines(file))
        Finally
            If saved Is Nothing Then IO.File.Delete(file) Else IO.File.WriteAllBytes(file, saved)
            Directory.Delete(root, True)
        End Try
    End Sub

    <Fact>
    Public Sub SearchParametersAndEditorDefaults()
        ' The expected text places fixed pieces between the flag, the search text and the count.
        ' The one-argument constructor therefore means empty text and a count of 0.
        Assert.Equal("14616True14620146240", New SearchParameters(True).Describe())
        Assert.Equal("14616False14620abc146243", New SearchParameters(False, "abc", 3).Describe())
        ' DefaultIndex is converted with CDbl so that all three values compare in one Double
        ' array.
        Assert.Equal({3.0, 1.5, -1.0}, {wizDeepClickEditor.EditorDefaults.LargeFactor, wizDeepClickEditor.EditorDefaults.SmallFactor, CDbl(wizDeepClickEditor.EditorDefaults.DefaultIndex)})
        Assert.Equal("14628", wizDeepClickEditor.EditorDefaults.DefaultText)
    End Sub

    <Theory>
    <InlineData(-1.0, 0.0, 0.1)>
    <InlineData(0.0, 0.0, 0.1)>
    <InlineData(0.3, 0.3, 1.0)>
    Public Sub Wait_Pauses(ByVal seconds As Double, ByVal least As Double, ByVal most As Double)
        Dim watch = Stopwatch.StartNew()
        Sync.PublicModule.Wait(CSng(seconds))
        Assert.InRange(watch.Elapsed.TotalSeconds, least, most)
    End Sub

    Private Shared Sub Run(ByVal program As String, ByVal wait As Boolean)
        ' "14676" selects the config editor, and any other name selects the installer.
        If program = "14676" Then Sync.PublicModule.RunDocZoomConfigEditor("editor.exe", "config.xml", wait) Else Sync.PublicModule.RunDocZoomInstaller("installer.exe", "config.xml", wait)
    End Sub

    ' The stand-in records its arguments in "<program>.args"; the format strings are brq
    ' placeholders (14680, 14696), so that is what it receives.
    <Theory>
    <InlineData("14676", True, "14680")>
    <InlineData("14676", False, "14680")>
    <InlineData("14692", True, "14696")>
    <InlineData("14692", False, "14696")>
    Public Sub RelatedProgram_Starts(ByVal program As String, ByVal wait As Boolean, ByVal arguments As String)
        Dim args = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, program) & ".args"
        ' The old args file is deleted first, so one left from an earlier run cannot pass the
        ' test.
        IO.File.Delete(args)
        Run(program, wait)
        ' When waiting, the call returns only after the program has ended, so the file must
        ' already exist. Otherwise the test polls for up to 20 seconds until the file exists and
        ' is not empty.
        If wait Then Assert.True(IO.File.Exists(args)) Else SpinWait.SpinUntil(Function() IO.File.Exists(args) AndAlso IO.File.ReadAllText(args) <> "", 20000)
        Assert.Equal(arguments, IO.File.ReadAllText(args).Trim())
    End Sub

    <Theory>
    <InlineData("14676", "MSG_DocZoomConfigEditorNotFound")>
    <InlineData("14692", "MSG_DocZoomInstallerNotFound")>
    Public Sub RelatedProgram_MissingShowsMessage(ByVal program As String, ByVal message As String)
        Dim file = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, program)
        ' Moving the program aside makes it missing. Finally moves it back even when an assertion
        ' fails.
        IO.File.Move(file, file & ".aside")
        Try
            Dim shown As String = Nothing
            ' Runs the call and closes each message box it raises, reading the box's text first.
            ' Single requires exactly one box.
            Assert.Single(WidgetEditorTests.ClosingBoxes(Sub() Run(program, False), Sub(f)
                                                                                         shown = CStr(WidgetEditorTests.Hidden(f, "msgbox_text"))
                                                                                         f.Close()
                                                                                     End Sub))
            Assert.Equal(Text(message), shown)
        Finally
            IO.File.Move(file & ".aside", file)
        End Try
    End Sub
End Class
