Option Strict On
Option Explicit On

Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Friend Module Resources
        
        Private resourceMan As Global.System.Resources.ResourceManager
        
        Private resourceCulture As Global.System.Globalization.CultureInfo
        
        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("SyncFolders.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property
        
        Friend ReadOnly Property actio_last_scan() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("actio_last_scan", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property AddScheduledTask() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("AddScheduledTask", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Administrator() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Administrator", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property BackgroundColor() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("BackgroundColor", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property ChangeScheduledTask() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ChangeScheduledTask", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property CircleProgress1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("CircleProgress1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property CircleProgress2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("CircleProgress2", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property CircleProgress3() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("CircleProgress3", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property CircleProgress4() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("CircleProgress4", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property CircleProgress5() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("CircleProgress5", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property CircleProgress6() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("CircleProgress6", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property CircleProgress7() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("CircleProgress7", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property CircleProgress8() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("CircleProgress8", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property close() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("close", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property collapse_all() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("collapse_all", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property DeleteScheduledTask() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("DeleteScheduledTask", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Donate() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Donate", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property expand_all() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("expand_all", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property ImportRulesFile() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ImportRulesFile", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Mail_Results() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Mail_Results", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Move_Down() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Move_Down", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Move_Up() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Move_Up", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property NewRulesFile() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("NewRulesFile", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property OpenRulesFile() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("OpenRulesFile", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property ProcessCompleted() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ProcessCompleted", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Redo() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Redo", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Rule_Backup_Normal() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Rule_Backup_Normal", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        Friend ReadOnly Property Rule_Backup_Selected() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Rule_Backup_Selected", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        Friend ReadOnly Property Rule_Copy_Normal() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Rule_Copy_Normal", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        Friend ReadOnly Property Rule_Copy_Selected() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Rule_Copy_Selected", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        Friend ReadOnly Property Rule_Synchronize_Normal() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Rule_Synchronize_Normal", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        Friend ReadOnly Property Rule_Synchronize_Selected() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Rule_Synchronize_Selected", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        Friend ReadOnly Property RuleColoring() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("RuleColoring", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property RuleCommands() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("RuleCommands", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property SaveRulesFile() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("SaveRulesFile", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property SendRulesFile() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("SendRulesFile", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Settings() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Settings", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property ShowAdditions() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ShowAdditions", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property ShowAdditionsGray() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ShowAdditionsGray", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property ShowAllResults() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ShowAllResults", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property ShowAllResultsGray() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ShowAllResultsGray", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property ShowConflicsAndErrors() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ShowConflicsAndErrors", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property ShowConflicsAndErrorsGray() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ShowConflicsAndErrorsGray", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property ShowDeletions() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ShowDeletions", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property ShowDeletionsGray() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ShowDeletionsGray", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property ShowNoActions() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ShowNoActions", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property ShowNoActionsGray() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ShowNoActionsGray", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property ShowOverwrites() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ShowOverwrites", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property ShowOverwritesGray() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ShowOverwritesGray", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property skin() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("skin", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property SwapFolders() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("SwapFolders", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Sync_Result_Add_Source_Folder() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Sync_Result_Add_Source_Folder", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        Friend ReadOnly Property Sync_Result_Add_Target_Folder() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Sync_Result_Add_Target_Folder", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        Friend ReadOnly Property Sync_Result_Conflict() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Sync_Result_Conflict", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        Friend ReadOnly Property Sync_Result_Conflict_Image() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Sync_Result_Conflict_Image", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Sync_Result_Delete_Source_File() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Sync_Result_Delete_Source_File", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        Friend ReadOnly Property Sync_Result_Delete_Source_File_With_Move() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Sync_Result_Delete_Source_File_With_Move", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        Friend ReadOnly Property Sync_Result_Delete_Source_Folder() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Sync_Result_Delete_Source_Folder", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        Friend ReadOnly Property Sync_Result_Delete_Target_File() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Sync_Result_Delete_Target_File", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        Friend ReadOnly Property Sync_Result_Delete_Target_File_With_Move() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Sync_Result_Delete_Target_File_With_Move", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        Friend ReadOnly Property Sync_Result_Delete_Target_Folder() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Sync_Result_Delete_Target_Folder", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        Friend ReadOnly Property Sync_Result_Left_Right_New() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Sync_Result_Left_Right_New", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        Friend ReadOnly Property Sync_Result_Left_Right_New_With_Move() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Sync_Result_Left_Right_New_With_Move", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        Friend ReadOnly Property Sync_Result_Left_Right_Overwrite() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Sync_Result_Left_Right_Overwrite", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        Friend ReadOnly Property Sync_Result_No_Action() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Sync_Result_No_Action", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        Friend ReadOnly Property Sync_Result_Right_Left_New() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Sync_Result_Right_Left_New", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        Friend ReadOnly Property Sync_Result_Right_Left_New_With_Move() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Sync_Result_Right_Left_New_With_Move", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        Friend ReadOnly Property Sync_Result_Right_Left_Overwrite() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Sync_Result_Right_Left_Overwrite", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        Friend ReadOnly Property SyncConflics() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("SyncConflics", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property SyncErrorsOrConflics() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("SyncErrorsOrConflics", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property SyncFolders_progress1() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("SyncFolders_progress1", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        Friend ReadOnly Property SyncFolders_progress2() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("SyncFolders_progress2", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        Friend ReadOnly Property SyncFolders_progress3() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("SyncFolders_progress3", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        Friend ReadOnly Property SyncFolders_progress4() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("SyncFolders_progress4", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        Friend ReadOnly Property SyncFolders_progress5() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("SyncFolders_progress5", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        Friend ReadOnly Property SyncFolders_progress6() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("SyncFolders_progress6", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        Friend ReadOnly Property SyncFolders_progress7() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("SyncFolders_progress7", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        Friend ReadOnly Property SyncFolders_progress8() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("SyncFolders_progress8", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        Friend ReadOnly Property SyncFolders_small() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("SyncFolders_small", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        Friend ReadOnly Property TextColor() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TextColor", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property undo() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("undo", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
