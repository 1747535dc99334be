Imports System.IO
Imports minoFen

Namespace Widgets
    ''' <summary>
    ''' The widget manager: the catalogue read from a Widgets folder holding one sub-folder per
    ''' widget assembly, each described by its WidgetAssemblyInfo.xml (minoFen.WidgetAssemblyInfo).
    ''' </summary>
    Friend Class WidgetManager
        ''' <summary>
        ''' Widget sub-folders that lack a file with exactly this name are skipped by the
        ''' constructor.
        ''' </summary>
        Friend Const AssemblyInfoFileName As String = "WidgetAssemblyInfo.xml"
        ''' <summary>
        ''' Filled only by the constructor, in the order Directory.GetDirectories returns the
        ''' sub-folders. Lookups take the first match by name, so a later folder with a duplicate
        ''' AssemblyName is never found.
        ''' </summary>
        Private ReadOnly assemblies As New List(Of WidgetAssemblyInfo)
        ''' <summary>
        ''' Built on the first WidgetImageList call and reused after that; the assembly list never
        ''' changes after construction, so the cache does not go stale.
        ''' </summary>
        Private images As ImageList

        Friend Sub New()
            ' The default catalogue is the "Widgets" folder under the application's base
            ' directory.
            Me.New(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Widgets"))
        End Sub

        Friend Sub New(ByVal widgetsFolder As String)
            ' A missing folder gives an empty catalogue rather than an error, and SetNodes then
            ' clears the tree and adds nothing.
            If Not Directory.Exists(widgetsFolder) Then Return
            For Each folder As String In Directory.GetDirectories(widgetsFolder)
                Dim infoFile As String = Path.Combine(folder, AssemblyInfoFileName)
                If Not File.Exists(infoFile) Then Continue For
                ' Errors from File.ReadAllText are not caught here, so they propagate out of the
                ' constructor.
                Dim oAssembly As WidgetAssemblyInfo = WidgetAssemblyInfo.LoadFromXML(File.ReadAllText(infoFile))
                ' The folder is recorded so that FileInAssemblyFolder can resolve each
                ' descriptor's file names against it.
                oAssembly.WidgetAssemblyFolder = folder
                assemblies.Add(oAssembly)
            Next
        End Sub

        Friend Function GetWidgetAssemblyInfo(ByVal assemblyName As String) As WidgetAssemblyInfo
            ' The match is exact and case-sensitive; an unknown name returns Nothing.
            Return assemblies.FirstOrDefault(Function(a) a.AssemblyName = assemblyName)
        End Function

        Friend Function GetWidgetClassInfo(ByVal assemblyName As String, ByVal className As String) As WidgetClassInfo
            Dim oAssembly As WidgetAssemblyInfo = GetWidgetAssemblyInfo(assemblyName)
            If oAssembly Is Nothing Then Return Nothing
            Return oAssembly.WidgetClasses.FirstOrDefault(Function(c) c.FullClassName = className)
        End Function

        Friend Function GetWidgetConfigEditorFilePath(ByVal assemblyName As String, ByVal className As String) As String
            Dim oClass As WidgetClassInfo = GetWidgetClassInfo(assemblyName, className)
            ' An unknown assembly or class gives ""; FileInAssemblyFolder also gives "" when the
            ' class names no file.
            If oClass Is Nothing Then Return ""
            Return FileInAssemblyFolder(assemblyName, oClass.WidgetConfigEditorFile)
        End Function

        Friend Function GetWidgetManualFilePath(ByVal assemblyName As String, ByVal className As String) As String
            Dim oClass As WidgetClassInfo = GetWidgetClassInfo(assemblyName, className)
            If oClass Is Nothing Then Return ""
            Return FileInAssemblyFolder(assemblyName, oClass.ManualFile)
        End Function

        Private Function FileInAssemblyFolder(ByVal assemblyName As String, ByVal fileName As String) As String
            ' In VB, Nothing = "" is True, so a missing file name also returns "". The lookup
            ' below assumes the assembly exists, which holds because every caller passes a name
            ' that has already been resolved.
            If fileName = "" Then Return ""
            Return Path.Combine(GetWidgetAssemblyInfo(assemblyName).WidgetAssemblyFolder, fileName)
        End Function

        Private Shared Function ImageKey(ByVal oAssembly As WidgetAssemblyInfo, ByVal oClass As WidgetClassInfo) As String
            ' This key names both the image in WidgetImageList and the leaf nodes in SetNodes, so
            ' the two must build it the same way. For example, assembly "A" and class "A.B" give
            ' "A|A.B".
            Return oAssembly.AssemblyName & "|" & oClass.FullClassName
        End Function

        ''' <summary>Each class's icon under its node's ImageKey; the default icon when it has none.</summary>
        Friend Function WidgetImageList() As ImageList
            If images IsNot Nothing Then Return images
            images = New ImageList With {.ImageSize = New Size(32, 32), .ColorDepth = ColorDepth.Depth32Bit}
            For Each oAssembly As WidgetAssemblyInfo In assemblies
                For Each oClass As WidgetClassInfo In oAssembly.WidgetClasses
                    ' A class with no icon gets the path ""; File.Exists("") is False, so it falls
                    ' back to the default icon.
                    Dim iconFile As String = FileInAssemblyFolder(oAssembly.AssemblyName, oClass.IconFile)
                    If File.Exists(iconFile) Then
                        images.Images.Add(ImageKey(oAssembly, oClass), New Bitmap(iconFile))
                    Else
                        images.Images.Add(ImageKey(oAssembly, oClass), My.Resources.DefaultWidgetIcons.widget_none)
                    End If
                Next
            Next
            Return images
        End Function

        ''' <summary>
        ''' One root node per assembly (Tag = its name) and one leaf per class matching the target
        ''' (Tag = class name); a class targeted All shows under every filter.
        ''' </summary>
        Friend Sub SetNodes(ByVal tree As TreeView, ByVal expandAll As Boolean, ByVal target As WidgetClassInfo.EnumAutoCompletionTarget)
            tree.Nodes.Clear()
            ' The image list is assigned before any nodes are added, so each leaf's image key
            ' resolves against it.
            tree.ImageList = WidgetImageList()
            For Each oAssembly As WidgetAssemblyInfo In assemblies
                ' A root node is added even when the filter leaves it with no children.
                Dim root As TreeNode = tree.Nodes.Add(oAssembly.AssemblyName)
                root.Tag = oAssembly.AssemblyName
                For Each oClass As WidgetClassInfo In oAssembly.WidgetClasses
                    ' A class is kept when the filter is All, when the class targets All, or when
                    ' the two targets are equal; any other pairing is skipped.
                    If target <> WidgetClassInfo.EnumAutoCompletionTarget.All AndAlso oClass.Target <> WidgetClassInfo.EnumAutoCompletionTarget.All AndAlso oClass.Target <> target Then Continue For
                    ' The image key also serves as the node's Name, and the same image is used
                    ' whether or not the node is selected.
                    Dim leaf As TreeNode = root.Nodes.Add(ImageKey(oAssembly, oClass), oClass.Title, ImageKey(oAssembly, oClass), ImageKey(oAssembly, oClass))
                    ' Together with the root's Tag, this gives the two arguments
                    ' GetWidgetClassInfo needs.
                    leaf.Tag = oClass.FullClassName
                    leaf.ToolTipText = oClass.Description
                Next
            Next
            If expandAll Then tree.ExpandAll()
        End Sub
    End Class
End Namespace
