Namespace wizDeepClickEditor
    ''' <summary>Lets the user copy the chosen file into the contents folder or link it where it is.</summary>
    Friend Class frmSelectLocalFileTreatment
        Inherits System.Windows.Forms.Form

        Friend Enum EnumLocalFileTreatment
            CopyToContentsFolder
            Link
        End Enum

        Friend WithEvents txtSourceFilePath As System.Windows.Forms.TextBox
        Friend WithEvents rdoCopy As System.Windows.Forms.RadioButton
        Friend WithEvents rdoLink As System.Windows.Forms.RadioButton
        ''' <summary>
        ''' When the form is shown with ShowDialog, OK and Cancel close it through their
        ''' DialogResult alone, with no click handlers.
        ''' </summary>
        Friend WithEvents btnOK As System.Windows.Forms.Button
        Friend WithEvents btnCancel As System.Windows.Forms.Button

        Friend Sub New()
            InitializeComponent()
        End Sub

        ''' <summary>
        ''' Only shown to the user: the text box is read-only, so the value comes back exactly as it
        ''' was set.
        ''' </summary>
        Friend Property SourceFilePath() As String
            Get
                Return Me.txtSourceFilePath.Text
            End Get
            Set(ByVal value As String)
                Me.txtSourceFilePath.Text = value
            End Set
        End Property

        ''' <summary>
        ''' Anything but the link button counts as copy, which is also the choice checked when the
        ''' dialog opens.
        ''' </summary>
        Friend ReadOnly Property FileTreatment() As EnumLocalFileTreatment
            Get
                If Me.rdoLink.Checked Then Return EnumLocalFileTreatment.Link
                Return EnumLocalFileTreatment.CopyToContentsFolder
            End Get
        End Property

        Private Sub InitializeComponent()
            Me.txtSourceFilePath = New System.Windows.Forms.TextBox()
            Me.rdoCopy = New System.Windows.Forms.RadioButton()
            Me.rdoLink = New System.Windows.Forms.RadioButton()
            Me.btnOK = New System.Windows.Forms.Button()
            Me.btnCancel = New System.Windows.Forms.Button()
            Me.SuspendLayout()
            Me.txtSourceFilePath.Location = New Point(12, 12)
            Me.txtSourceFilePath.Size = New Size(360, 20)
            Me.txtSourceFilePath.ReadOnly = True
            Me.rdoCopy.Location = New Point(12, 42)
            Me.rdoCopy.Size = New Size(360, 20)
            Me.rdoCopy.Text = "Copy the file into the contents folder"
            Me.rdoCopy.Checked = True
            Me.rdoLink.Location = New Point(12, 66)
            Me.rdoLink.Size = New Size(360, 20)
            Me.rdoLink.Text = "Link the file where it is"
            Me.btnOK.Location = New Point(216, 98)
            Me.btnOK.Text = "OK"
            Me.btnOK.DialogResult = DialogResult.OK
            Me.btnCancel.Location = New Point(297, 98)
            Me.btnCancel.Text = "Cancel"
            Me.btnCancel.DialogResult = DialogResult.Cancel
            Me.AcceptButton = Me.btnOK
            Me.CancelButton = Me.btnCancel
            Me.ClientSize = New Size(384, 133)
            Me.Controls.AddRange(New Control() {Me.txtSourceFilePath, Me.rdoCopy, Me.rdoLink, Me.btnOK, Me.btnCancel})
            Me.FormBorderStyle = FormBorderStyle.FixedDialog
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.StartPosition = FormStartPosition.CenterParent
            Me.Text = "Local file"
            Me.ResumeLayout(False)
        End Sub
    End Class
End Namespace
