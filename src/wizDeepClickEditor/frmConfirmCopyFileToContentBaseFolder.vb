Namespace wizDeepClickEditor
    ''' <summary>Asks whether a local file outside the contents folder is copied into it.</summary>
    Friend Class frmConfirmCopyFileToContentBaseFolder
        Inherits System.Windows.Forms.Form

        Friend WithEvents lblMessage As System.Windows.Forms.Label
        ''' <summary>
        ''' Both buttons set DialogResult, so clicking either one closes the modal dialog with that
        ''' result; Enter and Esc map to them through AcceptButton and CancelButton.
        ''' </summary>
        Friend WithEvents btnOK As System.Windows.Forms.Button
        Friend WithEvents btnCancel As System.Windows.Forms.Button

        Friend Sub New()
            InitializeComponent()
        End Sub

        Private Sub InitializeComponent()
            Me.lblMessage = New System.Windows.Forms.Label()
            Me.btnOK = New System.Windows.Forms.Button()
            Me.btnCancel = New System.Windows.Forms.Button()
            Me.SuspendLayout()
            Me.lblMessage.Location = New Point(12, 12)
            Me.lblMessage.Size = New Size(360, 48)
            Me.lblMessage.Text = "The file is outside the contents folder. It will be copied into the contents folder and linked by a relative path."
            Me.btnOK.Location = New Point(216, 72)
            Me.btnOK.Text = "OK"
            Me.btnOK.DialogResult = DialogResult.OK
            Me.btnCancel.Location = New Point(297, 72)
            Me.btnCancel.Text = "Cancel"
            Me.btnCancel.DialogResult = DialogResult.Cancel
            Me.AcceptButton = Me.btnOK
            Me.CancelButton = Me.btnCancel
            Me.ClientSize = New Size(384, 107)
            Me.Controls.AddRange(New Control() {Me.lblMessage, Me.btnOK, Me.btnCancel})
            Me.FormBorderStyle = FormBorderStyle.FixedDialog
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.StartPosition = FormStartPosition.CenterParent
            Me.Text = "Copy file"
            Me.ResumeLayout(False)
        End Sub
    End Class
End Namespace
