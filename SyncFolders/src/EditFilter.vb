''' <summary>
''' Edits the patterns of a file name filter, one a line. The caller fills TextBoxPatterns and the
''' caption and reads TextBoxPatterns back after OK.
''' </summary>
Public Class EditFilter
    Inherits System.Windows.Forms.Form

    Private Sub EditFilter_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        OK_Button.Text = GetResourceString("LabelOK")
        Cancel_Button.Text = GetResourceString("LabelCancel")
        ' The text is not selected, so the cursor stands at its end, on the empty last line.
        TextBoxPatterns.SelectionStart = TextBoxPatterns.Text.Length
    End Sub

End Class
