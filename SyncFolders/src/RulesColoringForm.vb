''' <summary>
''' Chooses the colours of the selected rules, or the colours of SyncFolders for all rules. The
''' caller sets the three values, shows the dialog and reads them back after OK.
''' </summary>
Public Class RulesColoringForm
    Inherits System.Windows.Forms.Form

    Friend UseSyncFoldersColorsForRules As Boolean
    Friend RulesBackgroundColor As Color
    Friend RulesTextColor As Color

    Private Sub RulesColoringForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = GetResourceString("ToolTipRuleColoring")
        CheckBoxUseSyncFoldersColors.Text = GetResourceString("LabelUseSyncFoldersColorsForRules")
        ButtonBackgroundColor.Text = GetResourceString("LabelBackgroundColor")
        ButtonTextColor.Text = GetResourceString("LabelTextColor")
        LabelExample.Text = GetResourceString("LabelExample")
        OK_Button.Text = GetResourceString("LabelOK")
        Cancel_Button.Text = GetResourceString("LabelCancel")
        CheckBoxUseSyncFoldersColors.Checked = UseSyncFoldersColorsForRules
        ShowColors()
    End Sub

    ''' <summary>
    ''' The example shows the colours of the rules; they can only be chosen while the colours of
    ''' SyncFolders are not used.
    ''' </summary>
    Private Sub ShowColors()
        LabelExample.BackColor = RulesBackgroundColor
        LabelExample.ForeColor = RulesTextColor
        ButtonBackgroundColor.Enabled = Not CheckBoxUseSyncFoldersColors.Checked
        ButtonTextColor.Enabled = Not CheckBoxUseSyncFoldersColors.Checked
        LabelExample.Enabled = Not CheckBoxUseSyncFoldersColors.Checked
    End Sub

    Private Sub CheckBoxUseSyncFoldersColors_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxUseSyncFoldersColors.CheckedChanged
        ShowColors()
    End Sub

    Private Sub ButtonBackgroundColor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonBackgroundColor.Click
        ColorDialog1.Color = RulesBackgroundColor
        If ColorDialog1.ShowDialog(Me) = DialogResult.OK Then RulesBackgroundColor = ColorDialog1.Color
        ShowColors()
    End Sub

    Private Sub ButtonTextColor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonTextColor.Click
        ColorDialog1.Color = RulesTextColor
        If ColorDialog1.ShowDialog(Me) = DialogResult.OK Then RulesTextColor = ColorDialog1.Color
        ShowColors()
    End Sub

    Private Sub OK_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        UseSyncFoldersColorsForRules = CheckBoxUseSyncFoldersColors.Checked
    End Sub

End Class
