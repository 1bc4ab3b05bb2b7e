' Shows the About dialog: on load it fills label texts from resource strings, fills the link
' labels from the current options, shows the version, hides the donate button's border and sets
' the banner header. The link labels and the donate button hand their address to ShellExecute. The
' header picture and header label drag the form: mouse down records the grab point, mouse move
' shifts the form by the cursor's offset from that point, and mouse up ends the drag.
Imports System.Windows.Forms.LinkLabel

Public Class AboutForm
    Const BorderWidth As Integer = 2
    Dim MoveForm As Boolean = False ' True if the Form is to be moved.
    ''' <summary>
    ''' Measured in the coordinates of the control that raised the event, not the form, because
    ''' e.Location is relative to that control.
    ''' </summary>
    Dim MoveForm_MousePosition As Point ' Position of the Mouse.

    Private Sub ButtonClose_Click(sender As Object, e As EventArgs) Handles ButtonClose.Click
        Me.Close()
    End Sub

    Private Sub AboutForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        SetLanguageDependentData()

        ' Take the data from the SyncOptions.
        LinkLabelMailAddress.Text = SyncOptions.pCurrentOptions.MailAddress
        LinkLabelHomePage.Text = SyncOptions.pCurrentOptions.WebAddressHomePage

        ' Haal versie nummer uit AssemblyInfo.vb
        VersionLabel.Text = SyncFoldersVersion(False)

        ' Aligns the header's left edge with the author label's X while keeping the header's own
        ' Y.
        LabelHeader.Location = New Point(LabelAuthor.Location.X, LabelHeader.Location.Y)

        ' Remove borders of donate button
        ButtonDonate.FlatAppearance.BorderColor = BackColor
        ' Hover and press colours also match the form background, so no highlight shows on the
        ' button.
        ButtonDonate.FlatAppearance.MouseDownBackColor = BackColor
        ButtonDonate.FlatAppearance.MouseOverBackColor = BackColor

        SetBannerHeaderAndCreateBorders(Me, HeaderPictureBox, LabelHeader)
    End Sub

    Private Sub SetLanguageDependentData()
        LabelAuthor.Text = GetResourceString("LabelAuthor", Nothing, Nothing, Nothing)
        LabelEmail.Text = GetResourceString("LabelEmail", Nothing, Nothing, Nothing)
        LabelLicense.Text = GetResourceString("LabelLicense", Nothing, Nothing, Nothing)
        LabelVersion.Text = GetResourceString("LabelVersion", Nothing, Nothing, Nothing)
        LabelHomepage.Text = GetResourceString("LabelHomepage", Nothing, Nothing, Nothing)
        LabelHeader.Text = GetResourceString("LabelAbout", Nothing, Nothing, Nothing)
        LabelFreeware.Text = GetResourceString("LabelFreeware", Nothing, Nothing, Nothing)
        ButtonDonate.Text = GetResourceString("LabelDonate", Nothing, Nothing, Nothing)
        ButtonClose.Text = GetResourceString("LabelClose", Nothing, Nothing, Nothing)
    End Sub


    Private Sub AboutForm_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' Focus needed otherwise first time ESC wil not be recognized.
        ButtonClose.Focus()
    End Sub

    Private Sub LinkLabelMailAddress_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabelMailAddress.LinkClicked
        Dim Address As String
        Try
            ' Builds a mailto URI with a fixed subject query; any failure here is swallowed.
            Address = "mailto:" & SyncOptions.pCurrentOptions.MailAddress & "?subject=SyncFolders"
            ' An empty verb runs the default handler, and show command 1 opens a normal window.
            Win32API.ShellExecute(IntPtr.Zero, "", Address, "", "", 1)
        Catch ex As Exception
            ' Do nothing.
        End Try
    End Sub

    Private Sub LinkLabelHomePage_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabelHomePage.LinkClicked
        ' Unlike the mail link, this call is not wrapped in Try, so an exception is not caught
        ' here.
        Win32API.ShellExecute(IntPtr.Zero, "", SyncOptions.pCurrentOptions.WebAddressHomePage, "", "", 1)
    End Sub

    Private Sub ButtonDonate_Click(sender As Object, e As EventArgs) Handles ButtonDonate.Click
        Win32API.ShellExecute(IntPtr.Zero, "", SyncOptions.pCurrentOptions.WebAddressDonate, "", "", 1)
    End Sub

    ' Mouse-control-procedures to move borderless Forms.
    Private Sub MoveForm_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) _
        Handles HeaderPictureBox.MouseDown, LabelHeader.MouseDown

        ' Only the left button starts a drag; other buttons leave the state unchanged.
        If e.Button = MouseButtons.Left Then
            ' Enable moving the form.
            MoveForm = True

            ' Record Cursor position relative To the form.
            MoveForm_MousePosition = e.Location
        End If
    End Sub

    Public Sub MoveForm_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) _
        Handles HeaderPictureBox.MouseMove, LabelHeader.MouseMove

        If MoveForm Then
            ' Move the form.
            Me.Location = Me.Location + (e.Location - MoveForm_MousePosition)
        End If
    End Sub

    Private Sub MoveForm_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) _
        Handles HeaderPictureBox.MouseUp, LabelHeader.MouseUp

        ' Only releasing the left button ends the drag, matching how the drag began.
        If e.Button = MouseButtons.Left Then
            ' Stop moving Form when Mouse-button up
            MoveForm = False
        End If
    End Sub

End Class
