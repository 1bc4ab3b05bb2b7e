' Adds a tooltip and a border colour to a picture box; the constructor creates the ToolTip that
' SetToolTip and RemoveToolTip use, and OnPaint draws the border before base painting.
Imports System.Windows.Forms

Public Class PictureBoxEnhanced
    Inherits PictureBox
    Private mBorderColor As Drawing.Color = Nothing
    Private mToolTip As ToolTip

    Public Sub New()
        mToolTip = New ToolTip()
    End Sub

    Public Sub SetToolTip(Text As String)
        mToolTip.SetToolTip(Me, Text)
    End Sub

    Public Sub RemoveToolTip()
        mToolTip.RemoveAll()
    End Sub

    Public Property BorderColor As Color
        Get
            Return mBorderColor
        End Get
        Set(value As Color)
            mBorderColor = value
        End Set
    End Property

    Protected Overrides Sub OnPaint(pe As PaintEventArgs)
        ' Color is a structure, so this test passes for every value.
        If Not IsNothing(mBorderColor) Then
            ControlPaint.DrawBorder(pe.Graphics, pe.ClipRectangle,
                              mBorderColor, ButtonBorderStyle.Solid)
        End If
        MyBase.OnPaint(pe)
    End Sub
End Class
