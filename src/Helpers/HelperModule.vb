' Shared helpers for a Windows Forms application: URL validation, reading embedded text resources,
' loading template and command auto-complete definitions from XML into module-level state, filling
' a tree with templates, and editing rectangle annotations in a PDF document. Loading goes through
' ReadResourceText, which returns the resource as a string, then LoadFromXML, whose result
' replaces Templates, SecondTemplates or CommandAutoCompleteInfo. GetCommandAutoCompleteStrings
' reads CommandAutoCompleteInfo, so LoadCommandAutoComplete must run first, while FillTemplateTree
' works on whichever template set it is given. The two PDF routines walk every annotation on every
' page and rewrite rectangle annotation Contents in place.
Namespace Helpers
Module HelperModule

#Region "Module members"

    ''' <summary>
    ''' Replaced wholesale by LoadTemplates on a successful parse; until then it is the instance
    ''' created here.
    ''' </summary>
    Friend Templates As New minoFen.dcTemplateInfo
    ''' <summary>
    ''' Written only by LoadSecondTemplates, under the same rules as Templates.
    ''' </summary>
    Friend SecondTemplates As New minoFen.dcTemplateInfo
    Friend WidgetManager As New Widgets.WidgetManager
    ''' <summary>
    ''' Set by LoadCommandAutoComplete, on success or failure, and read by
    ''' GetCommandAutoCompleteStrings.
    ''' </summary>
    Friend CommandAutoCompleteInfo As New minoFen.dzCommandAutoCompleteInfo

#End Region

#Region "Helper functions"

#Region "URL check"

    ''' <summary>
    ''' Checks a URL string in three stages: length, then whether System.Uri accepts it as relative
    ''' or absolute, then a prefix test that alone decides success. A string Uri parses but that
    ''' matches no prefix is rejected as an invalid relative URL; for example "#top" passes, "ab"
    ''' fails as too short, and "docs/a" fails on the last branch.
    ''' </summary>
    Friend Function CheckUrl(ByVal url As String) As UrlCheckResult

        Dim parsedUri As System.Uri

        ' Length is read before the Try, so url must not be Nothing.
        If url.Length < 3 Then Return New UrlCheckResult(False, My.Resources.ERROR_TooShortURL)

        Try
            ' Constructing the Uri makes malformed input throw, and the Catch turns that into a
            ' failed result carrying the exception message.
            parsedUri = New System.Uri(url, UriKind.RelativeOrAbsolute)

            If url.ToLower.StartsWith("www.") OrElse url.ToLower.StartsWith("?") OrElse url.ToLower.StartsWith("%3f") OrElse url.ToLower.StartsWith("[url prefix 4]") OrElse url.ToLower.StartsWith("[url prefix 5]") Then
                Return New UrlCheckResult(True)
            ElseIf url.StartsWith("\") Then
                Return New UrlCheckResult(True)
            ElseIf url.StartsWith("#") Then
                Return New UrlCheckResult(True)
            Else
                Return New UrlCheckResult(False, My.Resources.ERROR_RelativeURLInvalid)
            End If

        Catch ex As Exception

            Return New UrlCheckResult(False, My.Resources.ERROR_GeneralURLFormatError & "System.UriFormatException, error message: " & ex.Message)

        End Try

    End Function

#End Region

    ''' <summary>
    ''' Returns the full text of a manifest resource of the executing assembly, or an empty string
    ''' when no resource has that name, so callers cannot tell a missing resource from an empty one.
    ''' </summary>
    Friend Function ReadResourceText(ByVal resourceName As String) As String
        Dim resourceStream As System.IO.Stream
        Dim content As String

        resourceStream = Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream(resourceName)

        If resourceStream Is Nothing Then
            Return ""
        End If

        Dim reader As System.IO.StreamReader = New System.IO.StreamReader(resourceStream)

        content = reader.ReadToEnd

        reader.Close()

        resourceStream.Close()

        Return content

    End Function

    ''' <summary>
    ''' Reads the template XML resource and replaces Templates with the parsed result, reporting
    ''' problems in a message box instead of throwing.
    ''' </summary>
    Friend Sub LoadTemplates()
        Dim fileName As String

        Dim cultureName As String = System.Globalization.CultureInfo.CurrentUICulture.ToString.ToLower
        ' Every branch assigns the same resource name, so the UI culture decides only which branch
        ' runs; "en-us" and "zh-cn" both read TemplateConfig.xml.
        Select Case cultureName
            Case "en-us"
                fileName = "TemplateConfig.xml"
            Case Else
                If cultureName.StartsWith("[culture prefix]") Then
                    fileName = "TemplateConfig.xml"
                ElseIf cultureName = "[culture name]" Then
                    fileName = "TemplateConfig.xml"
                ElseIf cultureName.StartsWith("zh-") Then
                    fileName = "TemplateConfig.xml"
                Else
                    fileName = "TemplateConfig.xml"
                End If
        End Select

        Dim templateXml As String = ""

        Try
            ' A missing resource does not throw here; it yields an empty string that goes on to
            ' LoadFromXML.
            templateXml = ReadResourceText(fileName)

        Catch ex As Exception
            MsgBox(My.Resources.TemplateFileNotRead & "; error message: " & ex.Message)
            ' Leaving here skips the parse, so Templates is untouched.
            Exit Sub
        End Try

        Try
            ' If loading throws, Templates keeps its previous value, which starts as the empty
            ' instance from its declaration.
            Templates = minoFen.XmlSerializableClassBase(Of minoFen.dcTemplateInfo).LoadFromXML(templateXml)

        Catch ex As Exception
            MsgBox(My.Resources.ERROR_InvalidTemplateXMLString, MsgBoxStyle.Critical)
        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds the tree from scratch as two levels: one top node per category and, under it, one
    ''' child per item in the category's order.
    ''' </summary>
    Friend Sub FillTemplateTree(ByVal templateInfo As minoFen.dcTemplateInfo, ByVal treeView As System.Windows.Forms.TreeView, ByVal expandAll As Boolean)

        treeView.Nodes.Clear()

        Dim categoryNode As System.Windows.Forms.TreeNode = Nothing
        Dim itemNode As System.Windows.Forms.TreeNode = Nothing

        For Each category As minoFen.dcTemplateCategory In templateInfo.dcTemplateCategories

            categoryNode = New System.Windows.Forms.TreeNode(category.Name)

            With categoryNode

                .ToolTipText = category.Description
                .ImageIndex = category.ImageIndex
                .SelectedImageIndex = category.ImageIndex
                ' Category nodes get an empty-string Tag while item nodes get the item ID, so a
                ' selected item node yields its template ID through Tag.
                .Tag = ""

            End With

            For Each item As minoFen.dcTemplateItem In category.dcTempateItems

                itemNode = New System.Windows.Forms.TreeNode(item.Title)

                With itemNode

                    .ToolTipText = item.Description
                    .ImageIndex = item.ImageIndex
                    .SelectedImageIndex = item.ImageIndex
                    .Tag = item.ID

                End With

                categoryNode.Nodes.Add(itemNode)

            Next

            treeView.Nodes.Add(categoryNode)

        Next

        If expandAll Then

            treeView.ExpandAll()

        End If

    End Sub

    ''' <summary>
    ''' This mirrors LoadTemplates but fills SecondTemplates. Keep the culture mapping of the two
    ''' in step.
    ''' </summary>
    Friend Sub LoadSecondTemplates()
        Dim fileName As String

        Dim cultureName As String = System.Globalization.CultureInfo.CurrentUICulture.ToString.ToLower

        Select Case cultureName
            Case "en-us"

                fileName = "TemplateConfig.xml"
            Case Else
                If cultureName.StartsWith("[culture prefix]") Then
                    fileName = "TemplateConfig.xml"
                ElseIf cultureName = "[culture name]" Then
                    fileName = "TemplateConfig.xml"
                ElseIf cultureName.StartsWith("zh-") Then
                    fileName = "TemplateConfig.xml"
                Else
                    fileName = "TemplateConfig.xml"
                End If
        End Select

        Dim templateXml As String = ""
        Try
            templateXml = ReadResourceText(fileName)
        Catch ex As Exception
            MsgBox(My.Resources.TemplateFileNotRead & "; error message: " & ex.Message)
            Exit Sub
        End Try

        Try
            ' On a failed parse SecondTemplates keeps its previous value, as Templates does in
            ' LoadTemplates.
            SecondTemplates = minoFen.XmlSerializableClassBase(Of minoFen.dcTemplateInfo).LoadFromXML(templateXml)
        Catch ex As Exception
            MsgBox(My.Resources.ERROR_InvalidTemplateXMLString, MsgBoxStyle.Critical)
        End Try
    End Sub

#Region "PDF link button targets"

    ''' <summary>
    ''' For each rectangle annotation whose Author is "deepClickCode", decodes Contents into a
    ''' dcLinkButtonInfo and, for an Internal target "page:N" with N from firstPage to lastPage
    ''' inclusive, rewrites it to "page:" plus N + pageOffset. With firstPage 3, lastPage 5 and
    ''' pageOffset 2, "page:4" becomes "page:6" and "page:7" is left alone; a negative offset moves
    ''' targets back.
    ''' </summary>
    Friend Sub RenumberLinkButtonPages(ByVal document As O2S.Components.PDFView4NET.PDFDocument, ByVal firstPage As Integer, ByVal lastPage As Integer, ByVal pageOffset As Integer)

        With document

            For Each page As O2S.Components.PDFView4NET.PDFPage In .Pages

                Dim rectangle As O2S.Components.PDFView4NET.Annotations.PDFRectangleAnnotation

                Dim linkInfo As minoFen.dcLinkButtonInfo
                Dim pageNumber As Integer

                For Each annotation As O2S.Components.PDFView4NET.Annotations.PDFAnnotation In page.Annotations
                    Select Case True
                        Case TypeOf (annotation) Is O2S.Components.PDFView4NET.Annotations.PDFRectangleAnnotation

                            rectangle = CType(annotation, O2S.Components.PDFView4NET.Annotations.PDFRectangleAnnotation)

                            Select Case rectangle.Author

                                Case "deepClickCode"

                                    linkInfo = minoFen.dcLinkButtonInfo.LoadFromXML(StringHelper.Decode(rectangle.Contents))

                                    Select Case linkInfo.LinkType

                                        Case minoFen.dcLinkButtonInfo.EnumLinkType.Internal

                                            ' Takes the text after the first colon; a target with
                                            ' no colon or a non-numeric page throws, nothing here
                                            ' catches it, and annotations already rewritten stay
                                            ' rewritten.
                                            pageNumber = CInt(linkInfo.Target.Split(":"c)(1))

                                            If pageNumber >= firstPage AndAlso pageNumber <= lastPage Then

                                                linkInfo.Target = "page:" & (pageNumber + pageOffset)

                                                ' Only links in range are written back, through
                                                ' ToXML and TextEncoder.Encode; all other
                                                ' annotations keep their Contents unchanged.
                                                rectangle.Contents = TextEncoder.Encode(linkInfo.ToXML)

                                            End If

                                    End Select

                            End Select

                    End Select

                Next

            Next

        End With

    End Sub

#End Region

#Region "PDF rectangle contents"

    ''' <summary>
    ''' Walks every rectangle annotation regardless of Author and, where Contents end in the two
    ''' characters "20", drops only the final character, so "ABC20" becomes "ABC2". Repeat calls can
    ''' trim again: "A200" becomes "A20", and a second call makes it "A2".
    ''' </summary>
    Friend Sub TrimContentsEndingIn20(ByVal document As O2S.Components.PDFView4NET.PDFDocument)

        With document

            Dim rectangle As O2S.Components.PDFView4NET.Annotations.PDFRectangleAnnotation

            For Each page As O2S.Components.PDFView4NET.PDFPage In .Pages

                For Each annotation As O2S.Components.PDFView4NET.Annotations.PDFAnnotation In page.Annotations

                    Select Case True
                        Case TypeOf (annotation) Is O2S.Components.PDFView4NET.Annotations.PDFRectangleAnnotation

                            rectangle = CType(annotation, O2S.Components.PDFView4NET.Annotations.PDFRectangleAnnotation)
                            Select Case True
                                Case rectangle.Contents.EndsWith("20")
                                    rectangle.Contents = rectangle.Contents.Substring(0, rectangle.Contents.Length - 1)
                            End Select

                    End Select

                Next

            Next

        End With

    End Sub

#End Region

#Region "Command auto-complete"

    ''' <summary>
    ''' Replaces CommandAutoCompleteInfo with the list parsed from an embedded resource; as in the
    ''' template loaders, a missing resource reaches LoadFromXML as an empty string.
    ''' </summary>
    Friend Sub LoadCommandAutoComplete()

        Dim resourceName As String = "[command auto-complete resource]"

        Dim autoCompleteXml As String = ""

        Try
            autoCompleteXml = ReadResourceText(resourceName)

            ' Any failure while reading or parsing leaves CommandAutoCompleteInfo empty, so
            ' GetCommandAutoCompleteStrings returns an empty collection.
            CommandAutoCompleteInfo = minoFen.XmlSerializableClassBase(Of minoFen.dzCommandAutoCompleteInfo).LoadFromXML(autoCompleteXml)

        Catch ex As Exception
            'The module level variable CommandAutoCompleteInfo is not instaniated with custom application settings.
            CommandAutoCompleteInfo = New minoFen.dzCommandAutoCompleteInfo
        End Try

    End Sub

    ''' <summary>
    ''' Builds a new collection on each call from each entry's CommandString in list order,
    ''' reflecting whatever LoadCommandAutoComplete last stored.
    ''' </summary>
    Friend Function GetCommandAutoCompleteStrings() As System.Windows.Forms.AutoCompleteStringCollection

        Dim commandString As minoFen.dzCommandAutoCompleteString
        Dim collection As System.Windows.Forms.AutoCompleteStringCollection = New System.Windows.Forms.AutoCompleteStringCollection

        For Each commandString In CommandAutoCompleteInfo.dzCommandAutoCompleteStrings
            collection.Add(commandString.CommandString)
        Next

        Return collection

    End Function

#End Region

#End Region

End Module
End Namespace
