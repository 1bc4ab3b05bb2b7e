''' <summary>
''' Holds the outcome of comparing one file or folder between a source tree and a target tree. It
''' records the chosen action, the paths, sizes, dates, whether the item exists on each side, and
''' display settings for a list view. Every property only stores and returns its backing field, with
''' no checks or derived values. Any rules tying these values together must be kept by the code that
''' sets them.
''' </summary>
Public Class SynchronizationResult

  ''' <summary>
  ''' Actions a result can carry: copy in either direction, create or delete a file or folder on one
  ''' side, the conflict cases, or NoAction.
  ''' </summary>
  Public Enum SYNC_RESULT_ACTION
    SyncFileFromSourceToTarget
    SyncFileFromTargetToSource
    CreateSourceFile
    CreateSourceFileWithMove
    CreateTargetFile
    CreateTargetFileWithMove
    DeleteSourceFile
    DeleteSourceFileWithMove
    DeleteTargetFile
    DeleteTargetFileWithMove
    DeleteSourceFolder
    DeleteTargetFolder
    CreateSourceFolder
    CreateTargetFolder
    ConflictBothFilesChanged
    ConflictBothFilesAdded
    ConflictSourceChangedTargetDeletedOrRenamed
    ConflictSourceDeletedOrRenamedTargetChanged
    ConflictTargetNewerThanSource
    ConflictJunctionDifference
    NoAction
  End Enum

  ''' <summary>
  ''' Side selector read through UseSourceOrTargetForIcon.
  ''' </summary>
  Public Enum SOURCE_OR_TARGET_FOLDER
    SourceFolder
    TargetFolder
  End Enum

  ''' <summary>
  ''' Free-form key; nothing in this class checks that it is unique or non-empty.
  ''' </summary>
  Public Property PrimaryKey As String
    Get
      Return mPrimaryKey
    End Get
    Set(value As String)
      mPrimaryKey = value
    End Set
  End Property

  ''' <summary>
  ''' Stores a reference to another instance, not a copy, so changes made through either reference
  ''' are seen by both. Setting it does not set the back-link on the other instance.
  ''' </summary>
  Public Property MatchingSyncResult As SynchronizationResult
    Get
      Return mMatchingSyncResult
    End Get
    Set(value As SynchronizationResult)
      mMatchingSyncResult = value
    End Set
  End Property

  ''' <summary>
  ''' Kept separately from MatchingSyncResult, and nothing here keeps the two consistent, so callers
  ''' must set both together.
  ''' </summary>
  Public Property PrimaryKeyOfMatchingFile As String
    Get
      Return mPrimaryKeyOfMatchingFile
    End Get
    Set(value As String)
      mPrimaryKeyOfMatchingFile = value
    End Set
  End Property

  Public Property ShortName As String
    Get
      Return mShortName
    End Get
    Set(value As String)
      mShortName = value
    End Set
  End Property

  ''' <summary>
  ''' Together with ShortName this splits a relative path, but the class never joins the two parts.
  ''' </summary>
  Public Property RelativeNameWithoutShortName As String
    Get
      Return mRelativeNameWithoutShortName
    End Get
    Set(value As String)
      mRelativeNameWithoutShortName = value
    End Set
  End Property

  Public Property StartSourceFolder As String
    Get
      Return mStartSourceFolder
    End Get
    Set(value As String)
      mStartSourceFolder = value
    End Set
  End Property

  ''' <summary>
  ''' SyncAction and OriginalSyncAction use separate fields, so one can be changed while the other
  ''' keeps its earlier value.
  ''' </summary>
  Public Property SyncAction As SYNC_RESULT_ACTION
    Get
      Return mSyncAction
    End Get
    Set(value As SYNC_RESULT_ACTION)
      mSyncAction = value
    End Set
  End Property

  Public Property OriginalSyncAction As SYNC_RESULT_ACTION
    Get
      Return mOriginalSyncAction
    End Get
    Set(value As SYNC_RESULT_ACTION)
      mOriginalSyncAction = value
    End Set
  End Property

  Public Property StartTargetFolder As String
    Get
      Return mStartTargetFolder
    End Get
    Set(value As String)
      mStartTargetFolder = value
    End Set
  End Property

  Public Property SyncResultMessage As String
    Get
      Return mSyncResultMessage
    End Get
    Set(value As String)
      mSyncResultMessage = value
    End Set
  End Property

  ''' <summary>
  ''' Never initialised, so it stays the default empty Color until a caller assigns one.
  ''' </summary>
  Public Property ForeColor As Color
    Get
      Return mForeColor
    End Get
    Set(value As Color)
      mForeColor = value
    End Set
  End Property

  ''' <summary>
  ''' Its backing field starts at -1 rather than 0, so an unset index stays distinct from the first
  ''' image.
  ''' </summary>
  Public Property ListViewImageIndex As Integer
    Get
      Return mListViewImageIndex
    End Get
    Set(value As Integer)
      mListViewImageIndex = value
    End Set
  End Property

  ''' <summary>
  ''' Both lengths default to 0, which looks the same as an empty file, so use
  ''' FileOrFolderExistsInSource/InTarget to tell whether the item is actually there.
  ''' </summary>
  Public Property SourceFileLength As Long
    Get
      Return mSourceFileLength
    End Get
    Set(value As Long)
      mSourceFileLength = value
    End Set
  End Property

  ''' <summary>
  ''' Date and DateTime are the same type, so the property and its field match. Until set, the value
  ''' is Date.MinValue.
  ''' </summary>
  Public Property SourceFileDate As Date
    Get
      Return mSourceFileDate
    End Get
    Set(value As Date)
      mSourceFileDate = value
    End Set
  End Property

  Public Property TargetFileLength As Long
    Get
      Return mTargetFileLength
    End Get
    Set(value As Long)
      mTargetFileLength = value
    End Set
  End Property

  Public Property TargetFileDate As Date
    Get
      Return mTargetFileDate
    End Get
    Set(value As Date)
      mTargetFileDate = value
    End Set
  End Property

  ''' <summary>
  ''' Both existence flags default to False, and either can be set without the other.
  ''' </summary>
  Public Property FileOrFolderExistsInSource As Boolean
    Get
      Return mFileOrFolderExistsInSource
    End Get
    Set(value As Boolean)
      mFileOrFolderExistsInSource = value
    End Set
  End Property

  Public Property FileOrFolderExistsInTarget As Boolean
    Get
      Return mFileOrFolderExistsInTarget
    End Get
    Set(value As Boolean)
      mFileOrFolderExistsInTarget = value
    End Set
  End Property

  ''' <summary>
  ''' Link status is kept per side, so a source and target that differ in link type can both be
  ''' recorded.
  ''' </summary>
  Public Property SourceIsSymBolicLinkOrJunction As Boolean
    Get
      Return mSourceIsSymBolicLinkOrJunction
    End Get
    Set(value As Boolean)
      mSourceIsSymBolicLinkOrJunction = value
    End Set
  End Property

  Public Property TargetIsSymBolicLinkOrJunction As Boolean
    Get
      Return mTargetIsSymBolicLinkOrJunction
    End Get
    Set(value As Boolean)
      mTargetIsSymBolicLinkOrJunction = value
    End Set
  End Property

  Public Property UseSourceOrTargetForIcon As SOURCE_OR_TARGET_FOLDER
    Get
      Return mUseSourceOrTargetForIcon
    End Get
    Set(value As SOURCE_OR_TARGET_FOLDER)
      mUseSourceOrTargetForIcon = value
    End Set
  End Property

  ''' <summary>
  ''' Held as a string, so any numbering format is accepted unchanged.
  ''' </summary>
  Public Property RuleNumber As String
    Get
      Return mRuleNumber
    End Get
    Set(value As String)
      mRuleNumber = value
    End Set
  End Property

  ''' <summary>
  ''' A string, not a node object, so it holds no live link to any tree.
  ''' </summary>
  Public Property ReferenceToTreeNode As String
    Get
      Return mReferenceToTreeNode
    End Get
    Set(value As String)
      mReferenceToTreeNode = value
    End Set
  End Property

  ''' <summary>
  ''' Defaults to False through the explicit initialiser on its backing field.
  ''' </summary>
  Public Property ImageIndexWillAlreadyBeRead As Boolean
    Get
      Return mImageIndexWillAlreadyBeRead
    End Get
    Set(value As Boolean)
      mImageIndexWillAlreadyBeRead = value
    End Set
  End Property

  Public Property IsError As Boolean
    Get
      Return mIsError
    End Get
    Set(value As Boolean)
      mIsError = value
    End Set
  End Property

  ''' <summary>
  ''' Separates folder results from file results, since the enum has actions for both.
  ''' </summary>
  Public Property IsFolderAction As Boolean
    Get
      Return mIsFolderAction
    End Get
    Set(value As Boolean)
      mIsFolderAction = value
    End Set
  End Property

  ''' <summary>
  ''' Backing fields. Only the image index and this flag get explicit starting values, and the rest
  ''' take their type defaults (Nothing, 0, False, the first enum member).
  ''' </summary>
  Private mImageIndexWillAlreadyBeRead As Boolean = False
  Private mShortName As String
  Private mRelativeNameWithoutShortName As String
  Private mSyncAction As SYNC_RESULT_ACTION
  Private mOriginalSyncAction As SYNC_RESULT_ACTION
  Private mStartSourceFolder As String
  Private mStartTargetFolder As String
  Private mSyncResultMessage As String
  ''' <summary>
  ''' Starts at -1 so an unset index is never mistaken for image 0.
  ''' </summary>
  Private mListViewImageIndex As Integer = -1
  Private mSortText As String
  Private mForeColor As Color
  Private mPathForIcon As String
  Private mSelectedBeforeSort As Boolean
  Private mReferenceToTreeNode As String
  Private mIsFolderAction As Boolean
  Private mFileWillBeOverwritten As Boolean
  Private mFileOrFolderWillBeDeleted As Boolean
  Private mConflictSituation As Boolean
  Private mRuleNumber As String
  Private mPositionOfSyncResultInTotalArray As Integer
  Private mPrimaryKeyOfMatchingFile As String
  Private mMatchingSyncResult As SynchronizationResult
  Private mUseSourceOrTargetForIcon As SOURCE_OR_TARGET_FOLDER
  Private mSourceFileLength As Long
  Private mSourceFileDate As DateTime
  Private mTargetFileLength As Long
  Private mTargetFileDate As DateTime
  Private mSourceIsSymBolicLinkOrJunction As Boolean
  Private mTargetIsSymBolicLinkOrJunction As Boolean
  Private mPrimaryKey As String
  Private mIsError As Boolean
  Private mFileOrFolderExistsInSource As Boolean
  Private mFileOrFolderExistsInTarget As Boolean
End Class
