' Shows a dialog that announces a new version and asks the user whether to get it, returning Yes
' or No through DialogResult. On load, every caption comes from resource strings, and the question
' wording depends on portable mode. The form is dragged by its header picture and label:
' mouse-down records the grab point, mouse-move shifts the form, and mouse-up ends the drag, all
' sharing the MoveForm flag.
Imports SyncFolders.General
Public Class NewVersionForm
    Private MoveForm As Boolean = False
    Private MoveForm_MousePosition As Point

    Private Sub ButtonAnswerYes_Click(sender As Object, e As EventArgs) Handles ButtonAnswerYes.Click
        ' Setting DialogResult before Close lets a caller using ShowDialog read the user's answer.
        Me.DialogResult = DialogResult.Yes
        Me.Close()
    End Sub

    Private Sub ButtonAnswerNo_Click(sender As Object, e As EventArgs) Handles ButtonAnswerNo.Click
        Me.DialogResult = DialogResult.No
        Me.Close()
    End Sub

    Private Sub ButtonShowVersionText_Click(sender As Object, e As EventArgs) Handles ButtonShowVersionText.Click

        ' Opens the change-log address with the shell's default handler; 1 asks for a normally
        ' shown window.
        Win32API.ShellExecute(Nothing, "open", SyncOptions.pCurrentOptions.WebAddressChangeLog, "", "", 1)
    End Sub

    Private Sub NewVersionForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Me.Icon = MainForm.Icon
        Me.Text = GetResourceString("LabelNewVersion", Nothing, Nothing, Nothing)
        Me.QuestionPictureBox.Image = System.Drawing.SystemIcons.Question.ToBitmap
        Me.InformationLabel.Text = GetResourceString("LabelNewVersionAvailable", Nothing, Nothing, Nothing)
        ' Portable mode gets its own question text.
        If SyncOptions.pCurrentOptions.RunningInPortableMode Then
            Me.QuestionLabel.Text = GetResourceString("Message0171_1", Nothing, Nothing, Nothing)
        Else
            Me.QuestionLabel.Text = GetResourceString("Message0171_2", Nothing, Nothing, Nothing)
        End If
        Me.ButtonShowVersionText.Text = GetResourceString("LabelChanges", Nothing, Nothing, Nothing) & "..."
        Me.ButtonAnswerYes.Text = GetResourceString("LabelYes", Nothing, Nothing, Nothing)
        Me.ButtonAnswerNo.Text = GetResourceString("LabelNo", Nothing, Nothing, Nothing)

        SetBannerHeaderAndCreateBorders(Me, Me.HeaderPictureBox, Me.LabelHeader)
    End Sub

    Private Sub NewVersionForm_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown

        ShowWindowToUser(CInt(Me.Handle))
    End Sub

    ' for moving the form
    Private Sub MoveForm_MouseDown(sender As Object, e As MouseEventArgs) Handles HeaderPictureBox.MouseDown, LabelHeader.MouseDown

        ' Only the left button starts a drag, and only its release ends one.
        If e.Button = Windows.Forms.MouseButtons.Left Then
            MoveForm = True
            MoveForm_MousePosition = e.Location
        End If
    End Sub

    Public Sub MoveForm_MouseMove(sender As Object, e As MouseEventArgs) Handles HeaderPictureBox.MouseMove, LabelHeader.MouseMove
        If MoveForm Then
            ' e.Location is relative to the grabbed control, which moves with the form, so a grab
            ' at (10,5) moved to (14,8) shifts the form by (4,3).
            Me.Location = Me.Location + (e.Location - MoveForm_MousePosition)
        End If
    End Sub

    Private Sub MoveForm_MouseUp(sender As Object, e As MouseEventArgs) Handles HeaderPictureBox.MouseUp, LabelHeader.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Left Then
            MoveForm = False
        End If
    End Sub
End Class
