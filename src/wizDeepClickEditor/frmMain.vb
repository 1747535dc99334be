Imports System.IO
Imports minoFen

Namespace wizDeepClickEditor
    ''' <summary>
    ''' The program's main window: one widget editor for the widget info file named on the command
    ''' line. OK writes the edited widget back to that file, or to standard output when none was
    ''' named.
    ''' </summary>
    Friend Class frmMain
        Inherits System.Windows.Forms.Form

        Friend WithEvents WidgetEditor As ucWidgetInfoEditor
        Friend WithEvents btnOK As System.Windows.Forms.Button
        Friend WithEvents btnCancel As System.Windows.Forms.Button
        ''' <summary>
        ''' Empty when no file was named on the command line; the editor then starts from a new
        ''' widget and OK prints the XML instead of saving it.
        ''' </summary>
        Private ReadOnly widgetInfoFile As String

        Friend Sub New(ByVal sWidgetInfoFile As String)
            widgetInfoFile = sWidgetInfoFile
            InitializeComponent()

            Dim oWidgetInfo As dzWidgetInfo
            ' A named file that does not exist yet is not an error: the editor starts from a new
            ' widget, and OK later creates the file.
            If widgetInfoFile <> "" AndAlso File.Exists(widgetInfoFile) Then
                oWidgetInfo = dzWidgetInfo.LoadFromXML(File.ReadAllText(widgetInfoFile))
            Else
                oWidgetInfo = New dzWidgetInfo
            End If
            Me.WidgetEditor.WidgetManagerControl = Helpers.HelperModule.WidgetManager
            Me.WidgetEditor.WidgetInfos = oWidgetInfo
        End Sub

        Private Sub InitializeComponent()
            Dim buttonPanel As New System.Windows.Forms.FlowLayoutPanel()
            Me.WidgetEditor = New ucWidgetInfoEditor()
            Me.btnOK = New System.Windows.Forms.Button()
            Me.btnCancel = New System.Windows.Forms.Button()
            buttonPanel.Dock = DockStyle.Bottom
            buttonPanel.FlowDirection = FlowDirection.RightToLeft
            buttonPanel.Height = 36
            Me.btnCancel.Text = "Cancel"
            Me.btnCancel.DialogResult = DialogResult.Cancel
            Me.btnOK.Text = "OK"
            buttonPanel.Controls.Add(Me.btnCancel)
            buttonPanel.Controls.Add(Me.btnOK)
            Me.WidgetEditor.Dock = DockStyle.Fill
            Me.Controls.Add(Me.WidgetEditor)
            Me.Controls.Add(buttonPanel)
            Me.AcceptButton = Me.btnOK
            Me.CancelButton = Me.btnCancel
            Me.ClientSize = New Size(560, 560)
            Me.Text = Application.ProductName
        End Sub

        Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
            ' When the selection check fails, the form stays open and nothing is written.
            If Not Me.WidgetEditor.CheckWidgetSelection() Then Exit Sub

            Dim sXml As String = Me.WidgetEditor.WidgetInfos.ToXML()
            If widgetInfoFile <> "" Then
                ' Written as UTF-16 (Encoding.Unicode), replacing whatever the file held before.
                File.WriteAllText(widgetInfoFile, sXml, System.Text.Encoding.Unicode)
            Else
                Console.Out.WriteLine(sXml)
            End If
            ' Setting DialogResult before Close lets a caller of ShowDialog tell a saved edit from
            ' a cancelled one.
            Me.DialogResult = DialogResult.OK
            Me.Close()
        End Sub

        Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
            Me.Close()
        End Sub
    End Class
End Namespace
