Partial Public Class EditRuleForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The subfolders that the rule leaves out (column 59 of the rules list), edited through the
    ''' folder filter.
    ''' </summary>
    Friend SubfoldersToExcludeForRule As New List(Of String)

    Public Sub New()
        InitializeComponent()
        ' These two handlers carry no Handles clause.
        AddHandler Me.Load, AddressOf EditRuleForm_Load
        AddHandler Me.Activated, AddressOf EditRuleForm_Activated
    End Sub

End Class
