''' <summary>
''' Helpers shared by the program's windows: the banner at their top and bringing a window to the
''' front.
''' </summary>
Partial Module SyncLibrary

    Private ReadOnly BannerColorLeft As Color = Color.FromArgb(0, 60, 120)
    Private ReadOnly BannerColorRight As Color = Color.FromArgb(90, 150, 210)
    Private Const BannerBorderWidth As Integer = 2

    ''' <summary>
    ''' Gives the picture box a gradient from dark blue at the left to light blue at the right,
    ''' stretched over its whole width, so it also fits after a resize.
    ''' </summary>
    Public Sub MakeBannerPictureBoxGradient(ByVal Banner As PictureBox)
        Dim Gradient As New Bitmap(256, 8)
        Using Painter As Graphics = Graphics.FromImage(Gradient), Brush As New Drawing2D.LinearGradientBrush(New Rectangle(0, 0, Gradient.Width, Gradient.Height), BannerColorLeft, BannerColorRight, 0.0F)
            Painter.FillRectangle(Brush, 0, 0, Gradient.Width, Gradient.Height)
        End Using
        Banner.BackgroundImage = Gradient
        Banner.BackgroundImageLayout = ImageLayout.Stretch
    End Sub

    ''' <summary>
    ''' For the borderless dialogs: the header picture box gets the banner gradient with the header
    ''' label on it in white, showing the form's title, and the left, right and bottom edge of the
    ''' form get a thin border in the banner's colour.
    ''' </summary>
    Public Sub SetBannerHeaderAndCreateBorders(ByVal Frm As Form, ByVal Header As PictureBox, ByVal HeaderLabel As Label)
        MakeBannerPictureBoxGradient(Header)
        HeaderLabel.Parent = Header
        HeaderLabel.Text = Frm.Text
        HeaderLabel.BackColor = Color.Transparent
        HeaderLabel.ForeColor = Color.White
        For Each Side As DockStyle In {DockStyle.Left, DockStyle.Right, DockStyle.Bottom}
            Dim Border As New PictureBox
            Border.BackColor = BannerColorLeft
            Border.Size = New Size(BannerBorderWidth, BannerBorderWidth)
            Border.Dock = Side
            Frm.Controls.Add(Border)
        Next
    End Sub

    ''' <summary>
    ''' Brings the program's window with this handle to the front, restored if it was minimized.
    ''' Being topmost for a moment lifts it above the window of another program.
    ''' </summary>
    Public Sub ShowWindowToUser(ByVal Hwnd As Int32)
        Dim Frm As Form = TryCast(Control.FromHandle(New IntPtr(Hwnd)), Form)
        If IsNothing(Frm) Then Exit Sub
        If Frm.WindowState = FormWindowState.Minimized Then Frm.WindowState = FormWindowState.Normal
        Frm.TopMost = True
        Frm.TopMost = False
        Frm.Activate()
    End Sub

End Module
