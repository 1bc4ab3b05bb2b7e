' Draws a flat progress bar on a picture box surface. The properties only store colours, font,
' visibility and a percentage, and OnPaint reads them to draw a border, a fill proportional to
' ProgressValue and, optionally, centred percent text. No setter repaints, so the caller must
' invalidate the control after changing a value for the change to show.
Imports System
Imports System.Drawing.Drawing2D
Imports System.Drawing
Imports System.Windows.Forms

Public Class ProgressBarEx
    Inherits PictureBox
    Private mBorderColor As Drawing.Color = Drawing.Color.DarkGray
    Private mBackColor As Drawing.Color = Drawing.Color.White
    Private mProgressTextColor As Drawing.Color = Drawing.Color.FromArgb(64, 64, 64)
    Private mProgressColor As Drawing.Color = Drawing.Color.FromArgb(204, 247, 204)
    ''' <summary>
    ''' OnPaint reads this as a percentage, with 100 filling the inner width; the setter does not
    ''' clamp it.
    ''' </summary>
    Private mProgressValue As Integer = 0
    Private mShowProgressText As Boolean = True
    ''' <summary>
    ''' Stays Nothing until set, and while it is Nothing no percent text is drawn.
    ''' </summary>
    Private mProgressTextFont As Drawing.Font = Nothing

    Public Property ProgressTextColor As Color
        Get
            Return mProgressTextColor
        End Get
        Set(value As Color)
            mProgressTextColor = value
        End Set
    End Property

    Public Property BorderColor As Color
        Get
            Return mBorderColor
        End Get
        Set(value As Color)
            mBorderColor = value
        End Set
    End Property

    Public Overrides Property BackColor As Color
        Get
            Return mBackColor
        End Get
        Set(value As Color)
            mBackColor = value
        End Set
    End Property

    Public Property ProgressColor As Color
        Get
            Return mProgressColor
        End Get
        Set(value As Color)
            mProgressColor = value
        End Set
    End Property

    Public Property ShowProgressText As Boolean
        Get
            Return mShowProgressText
        End Get
        Set(value As Boolean)
            mShowProgressText = value
        End Set
    End Property
    Public Property ProgressTextFont As Font
        Get
            Return mProgressTextFont
        End Get
        Set(value As Font)
            mProgressTextFont = value
        End Set
    End Property

    Public Property ProgressValue As Integer
        Get
            Return mProgressValue
        End Get
        Set(value As Integer)
            mProgressValue = value
        End Set
    End Property

    Protected Overrides Sub OnPaint(pe As PaintEventArgs)
        Dim ProgressRect As Rectangle = New Rectangle

        If Not IsNothing(mBorderColor) Then
            ControlPaint.DrawBorder(pe.Graphics, ClientRectangle,
                              mBorderColor, ButtonBorderStyle.Solid)
        End If

        If Not IsNothing(mProgressValue) Then
            ' The fill starts one pixel in and loses two pixels of height so that it sits inside
            ' the one-pixel border drawn above.
            ProgressRect = ClientRectangle
            ProgressRect.X += 1
            ProgressRect.Y += 1
            ' The fill is that share of the inner width, e.g. a width of 202 at 50 gives
            ' 200 * 50 / 100 = 100 pixels.
            ProgressRect.Width = CInt((ProgressRect.Width - 2) * mProgressValue / 100)
            ProgressRect.Height -= 2
            ' The brush is created and disposed on each paint, so colour changes need no cleanup.
            Using ProgressBrush As New SolidBrush(mProgressColor)
                pe.Graphics.FillRectangle(ProgressBrush, ProgressRect)
            End Using
        End If

        ' Text needs both the flag and a font, and it is centred on the whole client area rather
        ' than on the fill.
        If mShowProgressText And Not IsNothing(mProgressValue) And Not IsNothing(mProgressTextFont) Then
            Using TextFormat As New StringFormat, TextBrush As New SolidBrush(mProgressTextColor)
                TextFormat.Alignment = StringAlignment.Center
                TextFormat.LineAlignment = StringAlignment.Center
                pe.Graphics.DrawString(mProgressValue.ToString & "%", mProgressTextFont, TextBrush, ClientRectangle, TextFormat)
            End Using
        End If
        ' Base painting runs last, so Paint event handlers draw over the bar.
        MyBase.OnPaint(pe)
    End Sub
End Class
