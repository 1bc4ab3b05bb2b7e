' Keeps, for one pair of source and target folders, a gzip-compressed text database in each
' folder. Each database records the relative folders and files of the sync entry the two folders
' share, together with a list of sync entries identified by GUIDs. The constructor decompresses
' both databases to temporary files and finds the entry both sides have in common, or starts a new
' one. It then loads only that entry's folders and files into sorted in-memory lists and keeps
' every other entry as raw lines. Callers add, mark, query and remove folders and files through
' paired source and target methods that binary-search those lists. SaveDatabasesToDisk writes the
' lists back through "_new" and "_old" files using locks and reserved disk space, and any failure
' sets a sticky error flag that makes most later calls do nothing.
#Region "Imports"

Imports System.IO
Imports System.Security
Imports System.Security.AccessControl
Imports System.Threading

#End Region

''' <summary>
''' Holds the in-memory state of both databases for one source/target pair. The error flag is reset
''' only inside the retry loops of SaveSyncDatabaseToDisk, so after any other failure an instance
''' stays in the error state.
''' </summary>
Public Class SyncDatabase

#Region "Structures and constants"

	''' <summary>
	''' Buffer size in bytes for each read and write while compressing and decompressing; files of
	''' any length are handled in 4096-byte chunks until Read returns 0.
	''' </summary>
	Private Const BYTES_CHUNCK As Integer = 4096

	''' <summary>
	''' One file record of the current sync entry. ShortFileName is stored lowercase and is the sort
	''' key FileFound searches on. As a structure it is copied when read from a List, so every
	''' change must be written back with Files.Item(index) = copy.
	''' </summary>
	Private Structure FILE_ENTRY_STRUCTURE

		Dim ShortFileName As String
		Dim LastWriteDateUTC As Date
		Dim FileLength As Long
		Dim HashValue As String
		''' <summary>
		''' Starts False for every record read from disk; on save a record is written only if this
		''' was set to True during the run, unless the save is told to ignore the flag.
		''' </summary>
		Dim FileExistsAfterProcessing As Boolean

	End Structure

	''' <summary>
	''' One folder record. RelativeFolderName is lowercase, sorts the folder list and is empty for
	''' the root folder. Files is a List reference, so Add, Insert and RemoveAt done through a copy
	''' of this structure change the stored folder too, while changes to the other two fields must
	''' be written back to the folder list.
	''' </summary>
	Private Structure FOLDER_ENTRY_STRUCTURE

		Dim RelativeFolderName As String
		Dim FolderExistsAfterProcessing As Boolean
		Dim Files As List(Of FILE_ENTRY_STRUCTURE)

	End Structure

	''' <summary>
	''' One sync entry from a database header: the GUID identifies the entry, and the number tags
	''' that entry's folder lines on disk.
	''' </summary>
	Private Structure SYNC_NUMBER_DATA

		Dim SyncNumber As Integer
		Dim SyncGuid As Guid

	End Structure

#End Region

#Region "Private variables"

	''' <summary>
	''' Full paths of the two database files, built in the constructor as the folder with a trailing
	''' slash plus the configured short database name.
	''' </summary>
	Private mDatabaseInSourceFolder As String = ""
	Private mDatabaseInTargetFolder As String = ""
	Private mSourceFolder As String = ""
	Private mTargetFolder As String = ""

	''' <summary>
	''' Holds only the most recent error text; each new failure overwrites it, and the compress and
	''' copy retries clear it before every attempt.
	''' </summary>
	Private mErrorMessage As String = ""
	Private mFileNameSourceToReserveSpace As String = ""
	Private mFileNameTargetToReserveSpace As String = ""

	''' <summary>
	''' Sticky failure flag: once True, the Add, Set, Remove and Contains methods return without
	''' doing anything, SaveSyncDatabaseToDisk refuses to write and the compress and decompress
	''' functions report False.
	''' </summary>
	Private mErrorFound As Boolean = False
	''' <summary>
	''' Set by DetermineCurrentSyncNumber when the two databases share no sync GUID and a new entry
	''' is created.
	''' </summary>
	Private mFirstTimeDatabaseIsBeingFilled As Boolean = False

	''' <summary>
	''' Name of the space-reserving file: the configured database name, a fixed marker and a fresh
	''' GUID in upper case with dashes turned into underscores, so each instance gets its own name.
	''' Field initializers run before the constructor body, so the constructor can already build the
	''' reserve paths from it.
	''' </summary>
	Private mShortNameDatabaseFileToReserveSpace As String = SyncOptions.pCurrentOptions.ShortNameDatabaseFile & "_tmp_0B3B4477_CBE0_4131_95D9_E4DE0AC1055F_" & System.Guid.NewGuid().ToString().ToUpper().Replace("-", "_")

	''' <summary>
	''' Folder records of the current sync entry, kept sorted by lowercase name so FolderFound can
	''' binary-search them and return insertion points for new folders.
	''' </summary>
	Private mAllSourceFolders As New List(Of FOLDER_ENTRY_STRUCTURE)
	Private mAllTargetFolders As New List(Of FOLDER_ENTRY_STRUCTURE)

	''' <summary>
	''' Raw lines of all other sync entries, copied unchanged from the loaded database and appended
	''' unchanged on save, so their data survives this run untouched.
	''' </summary>
	Private mSourceSavedData As New List(Of String)
	Private mTargetSavedData As New List(Of String)

	''' <summary>
	''' The sync entry in use for this run; its number selects which folder lines are loaded and
	''' tags the folder lines written on save.
	''' </summary>
	Private mCurrentSyncNumber As SYNC_NUMBER_DATA

	''' <summary>
	''' All sync entries read from each database header, sorted by GUID by GetSyncNumbers; a newly
	''' created current entry is appended at the end. They are written back as header line pairs on
	''' save.
	''' </summary>
	Private mSourceFolderSyncNumbers As New List(Of SYNC_NUMBER_DATA)
	Private mTargetFolderSyncNumbers As New List(Of SYNC_NUMBER_DATA)

	''' <summary>
	''' Every lock this instance holds, one entry per exact path string; RemoveAllLocksAndTmpFiles
	''' releases them all.
	''' </summary>
	Private mLockedFiles As New List(Of LockedFile)

#End Region

#Region "New"

	''' <summary>
	''' Each step runs only if no error was found and, when a worker is given, no cancellation is
	''' pending. Cancellation does not set mErrorFound, so a caller must check the worker itself
	''' before trusting an instance whose lists may be only partly loaded.
	''' </summary>
	Public Sub New(ByVal SourceFolder As String, ByVal TargetFolder As String, ByVal CurrentWorker As System.ComponentModel.BackgroundWorker, ByVal LockDatabaseFiles As Boolean, ByVal ReserceSpaceForDatabases As Boolean)

		mSourceFolder = FolderWithSlash(SourceFolder)
		mTargetFolder = FolderWithSlash(TargetFolder)

		mDatabaseInSourceFolder = mSourceFolder & SyncOptions.pCurrentOptions.ShortNameDatabaseFile
		mDatabaseInTargetFolder = mTargetFolder & SyncOptions.pCurrentOptions.ShortNameDatabaseFile

		mFileNameSourceToReserveSpace = FolderWithSlash(mSourceFolder) & mShortNameDatabaseFileToReserveSpace
		mFileNameTargetToReserveSpace = FolderWithSlash(mTargetFolder) & mShortNameDatabaseFileToReserveSpace

		' A database still locked after the retries stops construction at once; nothing has been
		' decompressed yet, so nothing needs cleaning up.
		If FileExists(mDatabaseInSourceFolder) Then
			If FileIsLockedWithRetry(mDatabaseInSourceFolder, 30) Then
				mErrorFound = True
				mErrorMessage = GetResourceString("Message0202", mDatabaseInSourceFolder, Nothing, Nothing)
				Exit Sub
			End If
		End If

		If IsNothing(CurrentWorker) OrElse (CurrentWorker.CancellationPending = False) Then

			If FileExists(mDatabaseInTargetFolder) Then
				If FileIsLockedWithRetry(mDatabaseInTargetFolder, 30) Then
					mErrorFound = True
					mErrorMessage = GetResourceString("Message0202", mDatabaseInTargetFolder, Nothing, Nothing)
					Exit Sub
				End If
			End If

			If IsNothing(CurrentWorker) OrElse (CurrentWorker.CancellationPending = False) Then

				' When no database exists, DeCompressDatabaseFile returns True without writing,
				' and the later readers treat a missing or headerless file as an empty database.
				Dim SourceDatabaseDeCompressed As String = GetTempFileNameEx(False)
				If Not DeCompressDatabaseFile(mDatabaseInSourceFolder, SourceDatabaseDeCompressed) Then
					mErrorFound = True
				End If

				If IsNothing(CurrentWorker) OrElse (CurrentWorker.CancellationPending = False) Then

					Dim TargetDatabaseDeCompressed As String = GetTempFileNameEx(False)
					' A failed source decompression does not stop this step, but either failure
					' keeps the load steps below from running.
					If Not DeCompressDatabaseFile(mDatabaseInTargetFolder, TargetDatabaseDeCompressed) Then
						mErrorFound = True
					End If

					If IsNothing(CurrentWorker) OrElse (CurrentWorker.CancellationPending = False) Then

						' The sync number must be known before loading, because LoadDatabase keeps
						' only the folder lines that carry mCurrentSyncNumber.SyncNumber.
						If Not mErrorFound Then mCurrentSyncNumber = DetermineCurrentSyncNumber(SourceDatabaseDeCompressed, TargetDatabaseDeCompressed)

						If Not mErrorFound Then If Not LoadDatabase(mAllSourceFolders, SourceDatabaseDeCompressed, mSourceSavedData) Then mErrorFound = True

						If IsNothing(CurrentWorker) OrElse (CurrentWorker.CancellationPending = False) Then

							If Not mErrorFound Then If Not LoadDatabase(mAllTargetFolders, TargetDatabaseDeCompressed, mTargetSavedData) Then mErrorFound = True

							' Lock the databases in the source and target folder
							If Not mErrorFound Then
								' Locking happens only after both loads succeeded; if it fails,
								' SetLockOnDatabaseInSourceAndTargetFolder leaves neither database
								' locked.
								If LockDatabaseFiles Then
									If Not SetLockOnDatabaseInSourceAndTargetFolder() Then mErrorFound = True
								End If
							End If

							' Reserve disk size for the databases with a dummy file
							If Not mErrorFound Then
								If ReserceSpaceForDatabases Then
									' The reserve files are created last, so their sizes are taken
									' from the databases as they are on disk at this moment.
									If Not CreateTmpFilesToReserveDiskSize() Then mErrorFound = True
								End If
							End If

						End If   ' If IsNothing(CurrentWorker) OrElse (CurrentWorker.CancellationPending = False)
					End If   ' If IsNothing(CurrentWorker) OrElse (CurrentWorker.CancellationPending = False)
					' The decompressed copies are only needed for loading and are deleted
					' whether or not an error occurred or the work was cancelled.
					Call DeleteNamedFileWithRetry(TargetDatabaseDeCompressed, 30)
				End If   ' If IsNothing(CurrentWorker) OrElse (CurrentWorker.CancellationPending = False)
				Call DeleteNamedFileWithRetry(SourceDatabaseDeCompressed, 30)
			End If   ' If IsNothing(CurrentWorker) OrElse (CurrentWorker.CancellationPending = False)
		End If   ' If IsNothing(CurrentWorker) OrElse (CurrentWorker.CancellationPending = False)
	End Sub

	''' <summary>
	''' Locks the source database and then the target database. Only an exception counts as a
	''' failure; if the target lock throws, the source lock is released again, so the caller ends
	''' with both locked or neither.
	''' </summary>
	Private Function SetLockOnDatabaseInSourceAndTargetFolder() As Boolean

		SetLockOnDatabaseInSourceAndTargetFolder = True

		Try
			SetFileLock(mDatabaseInSourceFolder)
		Catch ex As Exception
			mErrorFound = True
			mErrorMessage = GetResourceString("Message0054", MessageWithoutDot(ex.Message), Nothing, Nothing)
			SetLockOnDatabaseInSourceAndTargetFolder = False
		End Try

		If SetLockOnDatabaseInSourceAndTargetFolder Then
			Try
				SetFileLock(mDatabaseInTargetFolder)
			Catch ex As Exception
				RemoveFileLock(mDatabaseInSourceFolder)
				mErrorFound = True
				mErrorMessage = GetResourceString("Message0054", MessageWithoutDot(ex.Message), Nothing, Nothing)
				SetLockOnDatabaseInSourceAndTargetFolder = False
			End Try
		End If

	End Function

	''' <summary>
	''' Releases every held lock and deletes the reserve, "_old" and "_new" files in both folders.
	''' SaveDatabasesToDisk calls it on each of its exits, so after a successful save the "_old"
	''' copies are removed here as well.
	''' </summary>
	Public Sub RemoveAllLocksAndTmpFiles()

		RemoveAlllFileLocks()
		DeleteAllTmpFilesInSourceAndTargetFolder()

	End Sub

	Public ReadOnly Property ShortNameDatabaseFileToReserveSpace As String

		Get
			Return mShortNameDatabaseFileToReserveSpace
		End Get

	End Property
	''' <summary>
	''' Creates for each folder a hidden system file a little larger than that folder's database, so
	''' the space a new database needs stays taken until SaveSyncDatabaseToDisk deletes the reserve
	''' file just before copying the new database in. The files are created under temporary names,
	''' renamed into place and locked; on any failure no reserve file is left behind.
	''' </summary>
	Private Function CreateTmpFilesToReserveDiskSize() As Boolean

		Dim ErrorInfo As String
		Dim FolderError As String = ""

		CreateTmpFilesToReserveDiskSize = False

		' Reserve space for the database files
		Dim LengthSourceDatabase As Long = GetFileLength(mDatabaseInSourceFolder)
		Dim LengthTargetDatabase As Long = GetFileLength(mDatabaseInTargetFolder)

		' Add an extra MB to make resizing of the database less likely
		LengthSourceDatabase = ((LengthSourceDatabase \ 1048576) + 1) * 1024 * 1024
		LengthTargetDatabase = ((LengthTargetDatabase \ 1048576) + 1) * 1024 * 1024

		' Add 2 extra MB for safety reasons
		LengthSourceDatabase += 2 * 1024 * 1024
		LengthTargetDatabase += 2 * 1024 * 1024

		' Create file with random name and reserve disk space
		Dim TempFileNameSource As String = GetTempFileNameEx(False)
		Dim TempFileNameTarget As String = GetTempFileNameEx(False)

		Try

			Using fsSource As New FileStream(TempFileNameSource, FileMode.Create, FileAccess.Write, FileShare.None)
				' SetLength sets the file to the full size at once, without writing the bytes one
				' by one.
				fsSource.SetLength(LengthSourceDatabase)
			End Using

			Using fsTarget As New FileStream(TempFileNameTarget, FileMode.Create, FileAccess.Write, FileShare.None)
				fsTarget.SetLength(LengthTargetDatabase)
			End Using

			Win32API.SetFileAttributes(TempFileNameSource, FileAttributes.Hidden Or FileAttributes.System)
			Win32API.SetFileAttributes(TempFileNameTarget, FileAttributes.Hidden Or FileAttributes.System)

			' The source reserve is placed and locked before the target one; if the target rename
			' fails, the source reserve is unlocked and deleted so neither is left.
			If RenameFile(TempFileNameSource, mFileNameSourceToReserveSpace, False, ErrorInfo) Then

				SetFileLock(mFileNameSourceToReserveSpace)

				If RenameFile(TempFileNameTarget, mFileNameTargetToReserveSpace, False, ErrorInfo) Then

					SetFileLock(mFileNameTargetToReserveSpace)

					CreateTmpFilesToReserveDiskSize = True

				Else

					RemoveFileLock(mFileNameSourceToReserveSpace)
					Call DeleteNamedFileWithRetry(mFileNameSourceToReserveSpace, 30)

					FolderError = mTargetFolder
				End If

			Else
				FolderError = mSourceFolder
			End If

			' FolderError names whichever folder's rename failed, for use in the message.
			If CreateTmpFilesToReserveDiskSize = False Then
				mErrorFound = True
				mErrorMessage = GetResourceString("Message0183", FolderWithoutSlash(FolderError), MessageWithoutDot(ErrorInfo), Nothing)
			End If

		Catch ex As Exception
			mErrorFound = True
			mErrorMessage = GetResourceString("Message0197", MessageWithoutDot(ex.Message), "CreateTmpFilesToReserveDiskSize_2000", Nothing)
			CreateTmpFilesToReserveDiskSize = False

			' After an exception either reserve file may already exist under its final name, so
			' both are unlocked and deleted.
			RemoveFileLock(mFileNameSourceToReserveSpace)
			RemoveFileLock(mFileNameTargetToReserveSpace)

			Call DeleteNamedFileWithRetry(mFileNameSourceToReserveSpace, 30)
			Call DeleteNamedFileWithRetry(mFileNameTargetToReserveSpace, 30)
		Finally
			' The temporary files remain only when their rename did not happen; after a success
			' they have been renamed away and there is nothing to delete.
			If CreateTmpFilesToReserveDiskSize = False Then
				Call DeleteNamedFileWithRetry(TempFileNameSource, 30)
				Call DeleteNamedFileWithRetry(TempFileNameTarget, 30)
			End If
		End Try

	End Function

	Public ReadOnly Property DatabaseInSourceFolderExists

		Get
			Return FileExists(mDatabaseInSourceFolder)
		End Get
	End Property

	Public ReadOnly Property DatabaseInTargetFolderExists

		Get
			Return FileExists(mDatabaseInTargetFolder)
		End Get
	End Property

#End Region

#Region "Add folders"

	''' <summary>
	''' Each public source/target pair like this one passes its own folder list to one shared
	''' private routine; the other pairs below follow the same pattern.
	''' </summary>
	Public Sub AddFolderToSourceDatabase(ByVal RelativeFolderName As String)

		AddFolderToDatabase(mAllSourceFolders, RelativeFolderName)

	End Sub

	Public Sub AddFolderToTargetDatabase(ByVal RelativeFolderName As String)

		AddFolderToDatabase(mAllTargetFolders, RelativeFolderName)

	End Sub

	''' <summary>
	''' Inserts the lowercase folder at the position FolderFound returns, which keeps the list
	''' sorted, or marks an existing folder as existing. Parent folders are not marked here.
	''' </summary>
	Private Sub AddFolderToDatabase(ByRef AllFolders As List(Of FOLDER_ENTRY_STRUCTURE), ByVal RelativeFolderName As String)

		Dim FolderPosition As Integer
		Dim NewFolder As FOLDER_ENTRY_STRUCTURE

		If mErrorFound Then Exit Sub

		FolderPosition = 0

		' On a miss FolderFound sets FolderPosition to the insertion point: with "a" and "c" in
		' the list, searching "b" returns 1.
		If Not FolderFound(AllFolders, RelativeFolderName.ToLower, FolderPosition) Then

			NewFolder.Files = New List(Of FILE_ENTRY_STRUCTURE)()
			NewFolder.RelativeFolderName = RelativeFolderName.ToLower
			NewFolder.FolderExistsAfterProcessing = True
			AllFolders.Insert(FolderPosition, NewFolder)

		Else
			' The folder is a structure, so the flag is changed on a copy and the copy is stored
			' back at the same index.
			NewFolder = AllFolders.Item(FolderPosition)
			NewFolder.FolderExistsAfterProcessing = True

			AllFolders.Item(FolderPosition) = NewFolder
		End If

	End Sub

#End Region

#Region "Set folders to exists"

	Public Sub SetFolderInSourceDatabaseToExistsAfterProcessing(ByVal RelativeFolderName As String, ByVal AlsoFilesInFolder As Boolean)

		SetFolderInDatabaseToExistsAfterProcessing(mAllSourceFolders, RelativeFolderName, AlsoFilesInFolder)

	End Sub

	Public Sub SetFolderInTargetDatabaseToExistsAfterProcessing(ByVal RelativeFolderName As String, ByVal AlsoFilesInFolder As Boolean)

		SetFolderInDatabaseToExistsAfterProcessing(mAllTargetFolders, RelativeFolderName, AlsoFilesInFolder)

	End Sub

	''' <summary>
	''' Marks one folder, optionally all of its files, and then its ancestors, so that the save
	''' keeps them; a folder that is not in the list changes nothing.
	''' </summary>
	Private Sub SetFolderInDatabaseToExistsAfterProcessing(ByRef AllFolders As List(Of FOLDER_ENTRY_STRUCTURE), ByVal RelativeFolderName As String, ByVal AlsoFilesInFolder As Boolean)

		Dim FolderPosition As Integer
		Dim CurrentFolder As FOLDER_ENTRY_STRUCTURE
		Dim CurrentFile As FILE_ENTRY_STRUCTURE
		Dim CurrentFileIndex As Integer

		If mErrorFound Then Exit Sub

		FolderPosition = 0

		If FolderFound(AllFolders, RelativeFolderName.ToLower, FolderPosition) Then

			CurrentFolder = AllFolders.Item(FolderPosition)

			If AlsoFilesInFolder Then
				' Files
				For CurrentFileIndex = 0 To CurrentFolder.Files.Count - 1
					CurrentFile = CurrentFolder.Files(CurrentFileIndex)
					CurrentFile.FileExistsAfterProcessing = True

					' Because CurrentFile is a structure, put its value back in de list
					CurrentFolder.Files.Item(CurrentFileIndex) = CurrentFile
				Next
			End If

			CurrentFolder.FolderExistsAfterProcessing = True
			AllFolders.Item(FolderPosition) = CurrentFolder

			' The root folder has an empty name and no parent, so the upward walk starts only for
			' a non-empty name.
			If (RelativeFolderName.Length > 0) Then SetParentFolderInDatabaseToExists(AllFolders, GetPathFromFileOrFolderName(RelativeFolderName))

		End If

	End Sub

#End Region

#Region "Remove folders"

	Public Sub RemoveFolderFromSourceDatabase(ByVal RelativeFolderName As String)

		RemoveFolderFromDatabase(mAllSourceFolders, RelativeFolderName)

	End Sub

	Public Sub RemoveFolderFromTargetDatabase(ByVal RelativeFolderName As String)

		RemoveFolderFromDatabase(mAllTargetFolders, RelativeFolderName)

	End Sub

	''' <summary>
	''' Removes only the entry for this exact folder; its files go with it because they live inside
	''' the entry, but subfolder entries stay in the list.
	''' </summary>
	Private Sub RemoveFolderFromDatabase(ByRef AllFolders As List(Of FOLDER_ENTRY_STRUCTURE), ByVal RelativeFolderName As String)

		Dim FolderPosition As Integer

		If mErrorFound Then Exit Sub

		FolderPosition = 0

		If FolderFound(AllFolders, RelativeFolderName.ToLower, FolderPosition) Then

			AllFolders.RemoveAt(FolderPosition)

		End If

	End Sub

#End Region

#Region "Set subfolders in folders to exists"

	Public Sub SetAllSubFoldersInSourceFolderToExistsAfterProcessing(ByVal RelativeFolderName As String)

		SetAllSubFoldersInFolderToExistsAfterProcessing(mAllSourceFolders, RelativeFolderName)

	End Sub

	Public Sub SetAllSubFoldersInTargetFolderToExistsAfterProcessing(ByVal RelativeFolderName As String)

		SetAllSubFoldersInFolderToExistsAfterProcessing(mAllTargetFolders, RelativeFolderName)

	End Sub
	''' <summary>
	''' Marks every descendant of the folder, and all their files, as existing, but not the folder
	''' itself. Descendants are found by scanning forward from the folder's sorted position, and the
	''' scan stops at the first name that does not begin with the folder name plus a backslash: with
	''' "docs" at 3, "docs\a" at 4, "docs\a\b" at 5 and "media" at 6, entries 4 and 5 are marked.
	''' </summary>
	Private Sub SetAllSubFoldersInFolderToExistsAfterProcessing(ByRef AllFolders As List(Of FOLDER_ENTRY_STRUCTURE), ByVal RelativeFolderName As String)

		Dim FolderPosition As Integer
		Dim CurrentFolder As FOLDER_ENTRY_STRUCTURE
		Dim CurrentFile As FILE_ENTRY_STRUCTURE
		Dim CurrentFileIndex As Integer

		If mErrorFound Then Exit Sub

		FolderPosition = 0

		If FolderFound(AllFolders, RelativeFolderName.ToLower, FolderPosition) Then

			FolderPosition = FolderPosition + 1

			While FolderPosition <= AllFolders.Count - 1

				CurrentFolder = AllFolders.Item(FolderPosition)

				If CurrentFolder.RelativeFolderName > "" Then
					If CurrentFolder.RelativeFolderName.Length > RelativeFolderName.Length Then
						' The backslash in the prefix keeps a sibling such as "docs2" from
						' matching "docs"; its first five characters are "docs2", not "docs\".
						If Mid(CurrentFolder.RelativeFolderName, 1, RelativeFolderName.Length + 1) = RelativeFolderName.ToLower & "\" Then
							CurrentFolder.FolderExistsAfterProcessing = True
							' Files

							For CurrentFileIndex = 0 To CurrentFolder.Files.Count - 1

								CurrentFile = CurrentFolder.Files(CurrentFileIndex)
								CurrentFile.FileExistsAfterProcessing = True

								CurrentFolder.Files.Item(CurrentFileIndex) = CurrentFile

							Next

							AllFolders.Item(FolderPosition) = CurrentFolder
							FolderPosition = FolderPosition + 1
						Else
							' Setting the position to Count ends the While loop at the first entry
							' that is not a descendant.
							FolderPosition = AllFolders.Count
						End If
					Else

						' CurrentFolder.RelativeFolderName.Length > RelativeFolderName.Length

						FolderPosition = AllFolders.Count
					End If
				Else

					' CurrentFolder.RelativeFolderName > ""

					FolderPosition = AllFolders.Count
				End If   ' If CurrentFolder.RelativeFolderName > ""

			End While

		End If

	End Sub

#End Region

#Region "Check if folder exists"

	Public Function SourceDatabaseContainsFolder(ByVal RelativeFolderName As String) As Boolean

		SourceDatabaseContainsFolder = DatabaseContainsFolder(mAllSourceFolders, RelativeFolderName)

	End Function

	Public Function TargetDatabaseContainsFolder(ByVal RelativeFolderName As String) As Boolean

		TargetDatabaseContainsFolder = DatabaseContainsFolder(mAllTargetFolders, RelativeFolderName)

	End Function

	''' <summary>
	''' Returns False, the function's default value, when an error has already been found.
	''' </summary>
	Private Function DatabaseContainsFolder(ByRef AllFolders As List(Of FOLDER_ENTRY_STRUCTURE), ByVal RelativeFolderName As String) As Boolean

		Dim FolderPosition As Integer

		If mErrorFound Then Exit Function

		FolderPosition = 0

		DatabaseContainsFolder = FolderFound(AllFolders, RelativeFolderName.ToLower, FolderPosition)

	End Function

#End Region

#Region "Check if file exists"

	Public Function SourceDatabaseContainsFile(ByVal RelativeFileName As String, Optional ByRef LastWriteDateUTC As Date = Nothing, Optional ByRef FileLength As Long = 0L, Optional ByRef HashValue As String = "") As Boolean

		SourceDatabaseContainsFile = DatabaseContainsFile(mAllSourceFolders, RelativeFileName, LastWriteDateUTC, FileLength, HashValue)

	End Function

	Public Function TargetDatabaseContainsFile(ByVal RelativeFileName As String, Optional ByRef LastWriteDateUTC As Date = Nothing, Optional ByRef FileLength As Long = 0L, Optional ByRef HashValue As String = "") As Boolean

		TargetDatabaseContainsFile = DatabaseContainsFile(mAllTargetFolders, RelativeFileName, LastWriteDateUTC, FileLength, HashValue)

	End Function

	''' <summary>
	''' Looks up the file's folder by its parent path, then the file by its lowercase short name.
	''' The three ByRef values are overwritten only on a hit, so on a miss callers keep whatever
	''' they passed in.
	''' </summary>
	Private Function DatabaseContainsFile(ByRef AllFolders As List(Of FOLDER_ENTRY_STRUCTURE), ByVal RelativeFileName As String, Optional ByRef LastWriteDateUTC As Date = Nothing, Optional ByRef FileLength As Long = 0L, Optional ByRef HashValue As String = "") As Boolean

		Dim RelativeFolderName As String
		Dim ShortFileName As String
		Dim FilePosition As Integer
		Dim CurrentFolder As FOLDER_ENTRY_STRUCTURE

		If mErrorFound Then Exit Function

		RelativeFolderName = GetPathFromFileOrFolderName(RelativeFileName)
		ShortFileName = FileOrFolderWithoutPath(RelativeFileName)

		FilePosition = 0

		DatabaseContainsFile = False
		' FilePosition first receives the folder index and is reused for the file index once the
		' folder has been copied out.
		If FolderFound(AllFolders, RelativeFolderName.ToLower, FilePosition) Then

			' The folder in which the file needs to be searched has been found.

			CurrentFolder = AllFolders.Item(FilePosition)

			DatabaseContainsFile = FileFound(CurrentFolder.Files, ShortFileName.ToLower, FilePosition)
			If DatabaseContainsFile Then

				' File has been found

				LastWriteDateUTC = CurrentFolder.Files.Item(FilePosition).LastWriteDateUTC
				FileLength = CurrentFolder.Files.Item(FilePosition).FileLength
				HashValue = CurrentFolder.Files.Item(FilePosition).HashValue

			End If

		End If

	End Function

#End Region

#Region "Add files"

	Public Sub AddSourceFileToDatabase(ByVal RelativeFileName As String, ByVal LastWriteDateUTC As Date, ByVal FileLength As Long, ByVal HashValue As String)

		AddFileToDatabase(mAllSourceFolders, RelativeFileName, LastWriteDateUTC, FileLength, HashValue)

	End Sub

	Public Sub AddTargetFileToDatabase(ByVal RelativeFileName As String, ByVal LastWriteDateUTC As Date, ByVal FileLength As Long, ByVal HashValue As String)

		AddFileToDatabase(mAllTargetFolders, RelativeFileName, LastWriteDateUTC, FileLength, HashValue)

	End Sub

	''' <summary>
	''' Creates the folder if needed, then inserts or overwrites the file record, so a second call
	''' for the same file updates it rather than adding a duplicate. The file's folder is marked as
	''' existing, but its ancestors are not.
	''' </summary>
	Private Sub AddFileToDatabase(ByRef AllFolders As List(Of FOLDER_ENTRY_STRUCTURE), ByVal RelativeFileName As String, ByVal LastWriteDateUTC As Date, ByVal FileLength As Long, ByVal HashValue As String)

		Dim RelativeFolderName As String
		Dim ShortFileName As String
		Dim FolderPosition As Integer
		Dim FilePosition As Integer
		Dim CurrentFolder As FOLDER_ENTRY_STRUCTURE
		Dim CurrentFile As FILE_ENTRY_STRUCTURE

		If mErrorFound Then Exit Sub

		RelativeFolderName = GetPathFromFileOrFolderName(RelativeFileName)
		ShortFileName = FileOrFolderWithoutPath(RelativeFileName)

		FolderPosition = 0
		FilePosition = 0

		If Not FolderFound(AllFolders, RelativeFolderName.ToLower, FolderPosition) Then

			'  Add new folder

			CurrentFolder.Files = New List(Of FILE_ENTRY_STRUCTURE)()
			CurrentFolder.RelativeFolderName = RelativeFolderName.ToLower
			CurrentFolder.FolderExistsAfterProcessing = True
			AllFolders.Insert(FolderPosition, CurrentFolder)

		End If

		' Folder exists now. Retrieve folder

		CurrentFolder = AllFolders.Item(FolderPosition)

		' A default record is inserted at the sorted position and filled in below, so new and
		' existing files share the same code path.
		If Not FileFound(CurrentFolder.Files, ShortFileName.ToLower, FilePosition) Then

			' Add file

			CurrentFolder.Files.Insert(FilePosition, CurrentFile)
		End If

		' Reading the record back gives a copy; after its fields are set it is stored again at the
		' same index.
		CurrentFile = CurrentFolder.Files.Item(FilePosition)

		CurrentFile.ShortFileName = ShortFileName.ToLower
		CurrentFile.FileLength = FileLength
		CurrentFile.LastWriteDateUTC = LastWriteDateUTC
		CurrentFile.HashValue = HashValue
		CurrentFile.FileExistsAfterProcessing = True

		CurrentFolder.Files.Item(FilePosition) = CurrentFile
		CurrentFolder.FolderExistsAfterProcessing = True

		' The folder copy carries the changed flag, so it is stored back as well; its Files list
		' needed no write-back.
		AllFolders.Item(FolderPosition) = CurrentFolder

	End Sub

#End Region

#Region "Set files to exists"

	Public Sub SetFileInSourceDatabaseToExistsAfterProcessing(ByVal RelativeFileName As String)

		SetFileInDatabaseToExistsAfterProcessing(mAllSourceFolders, RelativeFileName)

	End Sub

	Public Sub SetFileInTargetDatabaseToExistsAfterProcessing(ByVal RelativeFileName As String)

		SetFileInDatabaseToExistsAfterProcessing(mAllTargetFolders, RelativeFileName)

	End Sub

	''' <summary>
	''' Marks one file and its folder as existing, then walks upward marking ancestors; an unknown
	''' folder or file changes nothing.
	''' </summary>
	Private Sub SetFileInDatabaseToExistsAfterProcessing(ByRef AllFolders As List(Of FOLDER_ENTRY_STRUCTURE), ByVal RelativeFileName As String)

		Dim RelativeFolderName As String
		Dim ShortFileName As String
		Dim FolderPosition As Integer
		Dim FilePosition As Integer
		Dim CurrentFolder As FOLDER_ENTRY_STRUCTURE
		Dim CurrentFile As FILE_ENTRY_STRUCTURE

		If mErrorFound Then Exit Sub

		RelativeFolderName = GetPathFromFileOrFolderName(RelativeFileName)
		ShortFileName = FileOrFolderWithoutPath(RelativeFileName)

		FolderPosition = 0
		FilePosition = 0

		If FolderFound(AllFolders, RelativeFolderName.ToLower, FolderPosition) Then

			CurrentFolder = AllFolders.Item(FolderPosition)

			If FileFound(CurrentFolder.Files, ShortFileName.ToLower, FilePosition) Then

				CurrentFile = CurrentFolder.Files.Item(FilePosition)

				CurrentFile.FileExistsAfterProcessing = True

				CurrentFolder.Files.Item(FilePosition) = CurrentFile
				CurrentFolder.FolderExistsAfterProcessing = True

				AllFolders.Item(FolderPosition) = CurrentFolder

				' Set also the parent directory to exists

				If RelativeFolderName.Length > 0 Then SetParentFolderInDatabaseToExists(AllFolders, GetPathFromFileOrFolderName(RelativeFolderName))

			End If

		End If

	End Sub
	''' <summary>
	''' Marks the given folder and then recurses to its parent. It stops when a folder is missing
	''' from the list, when a folder is already marked (ancestors above it are left as they are), or
	''' after the root with its empty name.
	''' </summary>
	Private Sub SetParentFolderInDatabaseToExists(ByRef AllFolders As List(Of FOLDER_ENTRY_STRUCTURE), ByVal RelativeParentFolder As String)

		Dim FolderPosition As Integer
		Dim CurrentFolder As FOLDER_ENTRY_STRUCTURE

		FolderPosition = 0

		If FolderFound(AllFolders, RelativeParentFolder.ToLower, FolderPosition) Then

			CurrentFolder = AllFolders.Item(FolderPosition)

			If CurrentFolder.FolderExistsAfterProcessing = False Then

				CurrentFolder.FolderExistsAfterProcessing = True

				AllFolders.Item(FolderPosition) = CurrentFolder

				If RelativeParentFolder.Length > 0 Then SetParentFolderInDatabaseToExists(AllFolders, GetPathFromFileOrFolderName(RelativeParentFolder))

			End If
		End If
	End Sub

#End Region

#Region "Remove file"

	Public Sub RemoveFileFromSourceDatabase(ByVal RelativeFileName As String)

		RemoveFileFromDatabase(mAllSourceFolders, RelativeFileName)

	End Sub

	Public Sub RemoveFileFromTargetDatabase(ByVal RelativeFileName As String)

		RemoveFileFromDatabase(mAllTargetFolders, RelativeFileName)

	End Sub

	''' <summary>
	''' Removes the file record from its folder; the folder entry stays even when it becomes empty.
	''' No write-back is needed because RemoveAt works on the Files list that the copy shares.
	''' </summary>
	Private Sub RemoveFileFromDatabase(ByRef AllFolders As List(Of FOLDER_ENTRY_STRUCTURE), ByVal RelativeFileName As String)

		Dim RelativeFolderName As String
		Dim ShortFileName As String
		Dim FilePosition As Integer
		Dim CurrentFolder As FOLDER_ENTRY_STRUCTURE

		If mErrorFound Then Exit Sub

		RelativeFolderName = GetPathFromFileOrFolderName(RelativeFileName)
		ShortFileName = FileOrFolderWithoutPath(RelativeFileName)

		FilePosition = 0

		If FolderFound(AllFolders, RelativeFolderName.ToLower, FilePosition) Then

			' Folder found. Retrieve folder

			CurrentFolder = AllFolders.Item(FilePosition)

			If FileFound(CurrentFolder.Files, ShortFileName.ToLower, FilePosition) Then

				' File has been found

				' Remove file from database
				CurrentFolder.Files.RemoveAt(FilePosition)

			End If

		End If

	End Sub

#End Region

#Region "Save databases to disk"

	''' <summary>
	''' Replaces both databases in stages. First each folder gets a complete "_new" file, then each
	''' live database is renamed to "_old", then each "_new" becomes the live database, or is
	''' deleted when it holds no folder or file lines. If a later stage fails, the "_old" files are
	''' renamed back. The two flags are passed unchanged to both folders.
	''' </summary>
	Public Function SaveDatabasesToDisk(ByVal IgnoreExistsAfterProcessing As Boolean, ByVal RemoveDataForCurrentSyncNumberFromDatabase As Boolean) As Boolean

		Dim DatabaseInSourceFolderWasSuccessSaved As Boolean = False
		Dim DatabaseInTargetFolderWasSuccessSaved As Boolean = False
		Dim DatabaseInSourceFolderIsEmptyAfterSave As Boolean
		Dim DatabaseInTargetFolderIsEmptyAfterSave As Boolean

		Dim SourceDatabaseFileName As String
		Dim SourceDatabaseOldFileName As String
		Dim SourceDatabaseNewFileName As String

		Dim TargetDatabaseFileName As String
		Dim TargetDatabaseOldFileName As String
		Dim TargetDatabaseNewFileName As String

		Dim ErrorInfo As String

		SaveDatabasesToDisk = False

		' The target is written only after the source succeeded, so on a failure at most the
		' source "_new" exists, and the cleanup deletes it.
		DatabaseInSourceFolderWasSuccessSaved = SaveDatabaseInSourceFolderToDisk(IgnoreExistsAfterProcessing, RemoveDataForCurrentSyncNumberFromDatabase, DatabaseInSourceFolderIsEmptyAfterSave)

		If DatabaseInSourceFolderWasSuccessSaved Then
			DatabaseInTargetFolderWasSuccessSaved = SaveDatabaseInTargetFolderToDisk(IgnoreExistsAfterProcessing, RemoveDataForCurrentSyncNumberFromDatabase, DatabaseInTargetFolderIsEmptyAfterSave)
		End If

		If (DatabaseInSourceFolderWasSuccessSaved = False) Or (DatabaseInTargetFolderWasSuccessSaved = False) Then
			RemoveAllLocksAndTmpFiles()
			Exit Function
		End If

		' Remove read only and so forth from source and target database

		SourceDatabaseFileName = mDatabaseInSourceFolder
		SourceDatabaseOldFileName = FolderWithSlash(mSourceFolder) & SyncOptions.pCurrentOptions.ShortNameDatabaseFile & "_old"

		TargetDatabaseFileName = mDatabaseInTargetFolder
		TargetDatabaseOldFileName = FolderWithSlash(mTargetFolder) & SyncOptions.pCurrentOptions.ShortNameDatabaseFile & "_old"

		' The live databases may be locked by this instance, so their locks are released before
		' they are renamed.
		RemoveFileLock(mDatabaseInSourceFolder)
		RemoveFileLock(mDatabaseInTargetFolder)

		Dim SourceFileAttributes As FileAttributes
		Dim TargetFileAttributes As FileAttributes

		' The attributes of the current live file, or the configured defaults when there is none,
		' are captured now and put back on the new live file at the end.
		If FileExists(mDatabaseInSourceFolder) Then
			SourceFileAttributes = GetFolderAttributes(mDatabaseInSourceFolder)
		Else
			SourceFileAttributes = GetDefaultAttributesForDatabaseFile()
		End If

		If FileExists(mDatabaseInTargetFolder) Then
			TargetFileAttributes = GetFolderAttributes(mDatabaseInTargetFolder)
		Else
			TargetFileAttributes = GetDefaultAttributesForDatabaseFile()
		End If

		' The source is renamed first; if the target rename then fails, the source "_old" is
		' renamed back so both folders still hold their previous database. A missing live database
		' is simply skipped.
		If FileExists(SourceDatabaseFileName) AndAlso (RenameFileWithRetry(SourceDatabaseFileName, SourceDatabaseOldFileName, True, 0, ErrorInfo) = False) Then
			mErrorFound = True
			mErrorMessage = GetResourceString("Message0099", SourceDatabaseFileName, SourceDatabaseOldFileName, MessageWithoutDot(ErrorInfo))
		ElseIf FileExists(TargetDatabaseFileName) AndAlso (RenameFileWithRetry(TargetDatabaseFileName, TargetDatabaseOldFileName, True, 0, ErrorInfo) = False) Then
			mErrorFound = True
			mErrorMessage = GetResourceString("Message0099", TargetDatabaseFileName, TargetDatabaseOldFileName, MessageWithoutDot(ErrorInfo))

			If FileExists(SourceDatabaseOldFileName) Then
				RenameFileWithRetry(SourceDatabaseOldFileName, SourceDatabaseFileName, True, 0, ErrorInfo)
			End If
		End If

		If mErrorFound = True Then
			RemoveAllLocksAndTmpFiles()
			Exit Function
		End If

		' The "_old" copies stay locked while "_new" is moved into place. Their paths are built
		' exactly as RemoveFileLock builds them below, because locks are matched by exact string.
		SetFileLock(FolderWithSlash(mSourceFolder) & SyncOptions.pCurrentOptions.ShortNameDatabaseFile & "_old")
		SetFileLock(FolderWithSlash(mTargetFolder) & SyncOptions.pCurrentOptions.ShortNameDatabaseFile & "_old")

		DatabaseInSourceFolderWasSuccessSaved = False
		DatabaseInTargetFolderWasSuccessSaved = False

		SourceDatabaseFileName = FolderWithSlash(mSourceFolder) & SyncOptions.pCurrentOptions.ShortNameDatabaseFile & "_new"
		SourceDatabaseOldFileName = mDatabaseInSourceFolder

		TargetDatabaseFileName = FolderWithSlash(mTargetFolder) & SyncOptions.pCurrentOptions.ShortNameDatabaseFile & "_new"
		TargetDatabaseOldFileName = mDatabaseInTargetFolder

		' The "_new" file was locked by SaveSyncDatabaseToDisk and is released here so it can be
		' renamed or deleted.
		RemoveFileLock(SourceDatabaseFileName)

		' An empty database is not kept: the "_new" file is deleted, and because the live file is
		' now "_old", the folder ends up with no database.
		If DatabaseInSourceFolderIsEmptyAfterSave Then

			DeleteNamedFileWithRetry(SourceDatabaseFileName, 30)
			DatabaseInSourceFolderWasSuccessSaved = True
		Else
			DatabaseInSourceFolderWasSuccessSaved = RenameFileWithRetry(SourceDatabaseFileName, SourceDatabaseOldFileName, True, 0, ErrorInfo)
		End If

		If DatabaseInSourceFolderWasSuccessSaved Then

			RemoveFileLock(TargetDatabaseFileName)

			If DatabaseInTargetFolderIsEmptyAfterSave Then
				DeleteNamedFileWithRetry(TargetDatabaseFileName, 30)
				DatabaseInTargetFolderWasSuccessSaved = True
			Else
				DatabaseInTargetFolderWasSuccessSaved = RenameFileWithRetry(TargetDatabaseFileName, TargetDatabaseOldFileName, True, 0, ErrorInfo)
			End If
		End If

		' Restore path: for each folder a new live file is deleted if present and "_old" is
		' renamed back to the live name. This runs for both folders even when only the target step
		' failed, because the source may already hold its new database.
		If (DatabaseInSourceFolderWasSuccessSaved = False) Or (DatabaseInTargetFolderWasSuccessSaved = False) Then
			mErrorFound = True

			If DatabaseInSourceFolderWasSuccessSaved = False Then
				mErrorMessage = GetResourceString("Message0099", SourceDatabaseFileName, SourceDatabaseOldFileName, MessageWithoutDot(ErrorInfo))
			Else
				mErrorMessage = GetResourceString("Message0099", TargetDatabaseFileName, TargetDatabaseOldFileName, MessageWithoutDot(ErrorInfo))
			End If

			SourceDatabaseFileName = FolderWithSlash(mSourceFolder) & SyncOptions.pCurrentOptions.ShortNameDatabaseFile & "_old"
			SourceDatabaseOldFileName = mDatabaseInSourceFolder

			If FileExists(SourceDatabaseOldFileName) Then DeleteNamedFileWithRetry(SourceDatabaseOldFileName, 30)
			RemoveFileLock(SourceDatabaseFileName)
			RenameFileWithRetry(SourceDatabaseFileName, SourceDatabaseOldFileName, True, 0, ErrorInfo)

			TargetDatabaseFileName = FolderWithSlash(mTargetFolder) & SyncOptions.pCurrentOptions.ShortNameDatabaseFile & "_old"
			TargetDatabaseOldFileName = mDatabaseInTargetFolder

			If FileExists(TargetDatabaseOldFileName) Then DeleteNamedFileWithRetry(TargetDatabaseOldFileName, 30)
			RemoveFileLock(TargetDatabaseFileName)
			RenameFileWithRetry(TargetDatabaseFileName, TargetDatabaseOldFileName, True, 0, ErrorInfo)

		Else

			' Set attributes back again

			Win32API.SetFileAttributes(ConvertToUnicodeName(mDatabaseInSourceFolder), SourceFileAttributes)
			Win32API.SetFileAttributes(ConvertToUnicodeName(mDatabaseInTargetFolder), TargetFileAttributes)

			' Success is reported only after both "_new" files have been moved into place or
			' deleted as empty.
			SaveDatabasesToDisk = True

		End If   ' If (DatabaseInSourceFolderWasSuccessSaved = False) Or (DatabaseInTargetFolderWasSuccessSaved = False) 

		RemoveAllLocksAndTmpFiles()

	End Function
	''' <summary>
	''' Passes the source list, sync entries, saved lines, path and folder kind to
	''' SaveSyncDatabaseToDisk.
	''' </summary>
	Private Function SaveDatabaseInSourceFolderToDisk(ByVal IgnoreExistsAfterProcessing As Boolean, ByVal RemoveDataForCurrentSyncNumberFromDatabase As Boolean, ByRef DatabaseIsEmptyAfterSave As Boolean) As Boolean

		SaveDatabaseInSourceFolderToDisk = True
		If SaveSyncDatabaseToDisk(mAllSourceFolders, mSourceFolderSyncNumbers, mSourceSavedData, mDatabaseInSourceFolder, IgnoreExistsAfterProcessing, RemoveDataForCurrentSyncNumberFromDatabase, SynchronizationResult.SOURCE_OR_TARGET_FOLDER.SourceFolder, DatabaseIsEmptyAfterSave) = False Then SaveDatabaseInSourceFolderToDisk = False

	End Function
	Private Function SaveDatabaseInTargetFolderToDisk(ByVal IgnoreExistsAfterProcessing As Boolean, ByVal RemoveDataForCurrentSyncNumberFromDatabase As Boolean, ByRef DatabaseIsEmptyAfterSave As Boolean) As Boolean

		SaveDatabaseInTargetFolderToDisk = True
		If SaveSyncDatabaseToDisk(mAllTargetFolders, mTargetFolderSyncNumbers, mTargetSavedData, mDatabaseInTargetFolder, IgnoreExistsAfterProcessing, RemoveDataForCurrentSyncNumberFromDatabase, SynchronizationResult.SOURCE_OR_TARGET_FOLDER.TargetFolder, DatabaseIsEmptyAfterSave) = False Then SaveDatabaseInTargetFolderToDisk = False

	End Function
	''' <summary>
	''' Writes one folder's database to a "_new" file next to it. A plain text file is written under
	''' a temporary name, compressed to a second temporary name and checked; the reserve file is
	''' then deleted and the result copied into place. DatabaseIsEmptyAfterSave stays True only when
	''' the current entry is dropped and there are no saved lines of other entries. Both temporary
	''' files are deleted on every path once created.
	''' </summary>
	Private Function SaveSyncDatabaseToDisk(ByRef AllFolders As List(Of FOLDER_ENTRY_STRUCTURE), ByRef SyncNumbers As List(Of SYNC_NUMBER_DATA), ByRef SavedData As List(Of String), ByVal DatabaseNameCompressed As String, ByVal IgnoreExistsAfterProcessing As Boolean, ByVal RemoveDataForCurrentSyncNumberFromDatabase As Boolean, ByVal SourceOrTarget As SynchronizationResult.SOURCE_OR_TARGET_FOLDER, ByRef DatabaseIsEmptyAfterSave As Boolean) As Boolean

		Dim FolderPosition As Integer
		Dim FilePosition As Integer
		Dim CurrentFolder As FOLDER_ENTRY_STRUCTURE
		Dim CurrentFile As FILE_ENTRY_STRUCTURE
		Dim CurrentSyncNumberData As SYNC_NUMBER_DATA
		Dim FileNameReserveSpace As String
		Dim NewDatabaseFileName As String
		Dim ErrorInfo As String

		' Plaats de files met de juiste volgorde in de database
		SaveSyncDatabaseToDisk = False

		If mErrorFound Then Exit Function

		DatabaseIsEmptyAfterSave = True

		' Save database to disk

		Dim TempDatabaseFileName As String = GetTempFileNameEx(False)
		Dim TempDatabaseFileNameCompressed As String = GetTempFileNameEx(False)

		Try

			' Write database to disk
			Using objTextFile As New StreamWriter(TempDatabaseFileName)

				' Header line that LoadDatabase and GetSyncNumbers require as the first line;
				' without it a database is read as empty.
				objTextFile.WriteLine("DatabaseFileSyncFolders")

				' Write all sync numbers that are on disk to the database
				For SyncNumberIndex As Integer = 0 To SyncNumbers.Count - 1

					CurrentSyncNumberData = SyncNumbers.Item(SyncNumberIndex)

					' With RemoveDataForCurrentSyncNumberFromDatabase the current entry's GUID
					' line pair is left out, together with its folder and file lines below.
					If (RemoveDataForCurrentSyncNumberFromDatabase = False) OrElse (CurrentSyncNumberData.SyncGuid <> mCurrentSyncNumber.SyncGuid) Then
						' Do not alter the database

						objTextFile.WriteLine("SyncDataGuid" & CurrentSyncNumberData.SyncGuid.ToString())
						' Header format: "SyncDataGuid" (12 characters) followed by the GUID, then
						' "SyncDataNumber" (14 characters) followed by the number, which is why
						' GetSyncNumbers reads from positions 13 and 15.
						objTextFile.WriteLine("SyncDataNumber" & CurrentSyncNumberData.SyncNumber.ToString())

					End If

				Next

				If RemoveDataForCurrentSyncNumberFromDatabase = False Then

					' Display all files and subfolders with sync number
					DatabaseIsEmptyAfterSave = False

					For FolderPosition = 0 To AllFolders.Count - 1

						' Save folder

						CurrentFolder = AllFolders.Item(FolderPosition)

						If (IgnoreExistsAfterProcessing = True) OrElse (CurrentFolder.FolderExistsAfterProcessing = True) Then

							' Folder line "|F|<sync number>|<folder>"; its file lines follow it
							' directly, which is how LoadDatabase attaches files to the last
							' folder it read. With sync number 5, the root folder is written as
							' "|F|5|".
							objTextFile.WriteLine("|F|" & mCurrentSyncNumber.SyncNumber.ToString() & "|" & CurrentFolder.RelativeFolderName)

							' Add all files that are in the database to the string array

							For FilePosition = 0 To CurrentFolder.Files.Count - 1

								CurrentFile = CurrentFolder.Files.Item(FilePosition)

								If (IgnoreExistsAfterProcessing = True) OrElse (CurrentFile.FileExistsAfterProcessing = True) Then

									' File line "name|date|length|hash|"; Windows does not allow
									' "|" in file names, so it works as a separator. Records are
									' written in list order, which keeps them sorted for
									' LoadDatabase, which appends them without searching.
									objTextFile.WriteLine(CurrentFile.ShortFileName & "|" & DateToStringforFile(CurrentFile.LastWriteDateUTC) & "|" & CurrentFile.FileLength.ToString() & "|" & CurrentFile.HashValue & "|")

								End If   ' If (CurrentFile.FileExistsAfterProcessing = True) Or (IgnoreExistsAfterProcessing = True)

							Next

						End If   ' If (CurrentFolder.FolderExistsAfterProcessing = True) Or (IgnoreExistsAfterProcessing = True)

					Next

				End If

				' The saved data is added again to the database

				For SavedDataIndex As Integer = 0 To SavedData.Count - 1
					' Any saved line of another entry makes the database non-empty.
					DatabaseIsEmptyAfterSave = False
					objTextFile.WriteLine(SavedData.Item(SavedDataIndex))

				Next

				' This blank line ends the folder and file loop in LoadDatabase.
				objTextFile.WriteLine("")

			End Using

			' The folder that holds the database must still exist before anything is copied into
			' it.
			If FolderExists(GetPathFromFileOrFolderName(DatabaseNameCompressed), False, Nothing) = False Then
				mErrorFound = True
				mErrorMessage = GetResourceString("Message0190", GetPathFromFileOrFolderName(DatabaseNameCompressed), Nothing, Nothing)
			End If

			If mErrorFound = False Then
				' Up to 30 attempts, 100 ms apart. The flag is reset before each attempt because
				' CompressDatabaseFile reports failure through mErrorFound and returns False
				' whenever it is set, so a stale flag would fail every attempt. After the last
				' failed attempt the flag stays set and the copy below is skipped.
				For Attempt As Integer = 1 To 30
					mErrorFound = False
					mErrorMessage = ""
					If CompressDatabaseFile(TempDatabaseFileNameCompressed, TempDatabaseFileName) Then
						' The compressed file is accepted only when MagicNumberOfFileMatchesGZIP
						' confirms the gzip header.
						If MagicNumberOfFileMatchesGZIP(TempDatabaseFileNameCompressed) Then
							Exit For
						Else
							mErrorFound = True
							mErrorMessage = GetResourceString("Message0054", "It is not possible to compress the Syncfolders database. Technical information: CompressDatabaseFile_6000", Nothing, Nothing)
						End If
					End If
					Thread.Sleep(100)
				Next
			End If

			If mErrorFound = False Then

				' Set attributes of database
				Win32API.SetFileAttributes(TempDatabaseFileNameCompressed, FileAttributes.Hidden Or FileAttributes.System)

				' Remove reserve space file
				If SourceOrTarget = SynchronizationResult.SOURCE_OR_TARGET_FOLDER.SourceFolder Then
					' Built the same way as the reserve paths in the constructor, so the lock
					' entry set in CreateTmpFilesToReserveDiskSize matches this string.
					FileNameReserveSpace = FolderWithSlash(mSourceFolder) & mShortNameDatabaseFileToReserveSpace
				Else
					FileNameReserveSpace = FolderWithSlash(mTargetFolder) & mShortNameDatabaseFileToReserveSpace
				End If

				' Deleting the reserve file frees the disk space it held right before the new
				' database is copied into the same folder.
				RemoveFileLock(FileNameReserveSpace)
				DeleteNamedFileWithRetry(FileNameReserveSpace, 30)


				If SourceOrTarget = SynchronizationResult.SOURCE_OR_TARGET_FOLDER.SourceFolder Then
					NewDatabaseFileName = FolderWithSlash(mSourceFolder) & SyncOptions.pCurrentOptions.ShortNameDatabaseFile & "_new"
				Else
					NewDatabaseFileName = FolderWithSlash(mTargetFolder) & SyncOptions.pCurrentOptions.ShortNameDatabaseFile & "_new"
				End If

				' Any "_new" file left from an earlier run is removed first.
				DeleteNamedFileWithRetry(NewDatabaseFileName, 30)

				' Same retry pattern as the compression loop; a copy whose header check fails is
				' deleted and tried again. On success the "_new" file stays locked until
				' SaveDatabasesToDisk moves it into place.
				For Attempt As Integer = 1 To 30
					mErrorFound = False
					mErrorMessage = ""
					If Not CopyNamedFile(TempDatabaseFileNameCompressed, NewDatabaseFileName, ErrorInfo) Then
						mErrorFound = True
						mErrorMessage = GetResourceString("Message0197", MessageWithoutDot(ErrorInfo), "SaveTmpSyncDatabaseToDisk_1000", Nothing)
					Else
						If Not MagicNumberOfFileMatchesGZIP(NewDatabaseFileName) Then
							Call DeleteNamedFileWithRetry(NewDatabaseFileName, 30)
							mErrorFound = True
							mErrorMessage = GetResourceString("Message0054", "Copying the compressed database file from '" & GetPathFromFileOrFolderName(TempDatabaseFileNameCompressed) & "' to '" & GetPathFromFileOrFolderName(NewDatabaseFileName) & "' disrupted the content of the file. Technical information: SaveTmpSyncDatabaseToDisk_1500", Nothing, Nothing)
						Else
							SaveSyncDatabaseToDisk = True
							SetFileLock(NewDatabaseFileName)
							Exit For
						End If
					End If
					Thread.Sleep(100)
				Next
			End If

		Catch ex As Exception
			mErrorFound = True
			mErrorMessage = GetResourceString("Message0197", MessageWithoutDot(ex.Message), "SaveTmpSyncDatabaseToDisk_2000", Nothing)

			SaveSyncDatabaseToDisk = False
		End Try
		' Reached after success, failure and exceptions alike.
		DeleteNamedFileWithRetry(TempDatabaseFileName, 30)
		DeleteNamedFileWithRetry(TempDatabaseFileNameCompressed, 30)

	End Function

	''' <summary>
	''' Deletes every extra file this class can leave in either folder, including names that were
	''' never created.
	''' </summary>
	Private Sub DeleteAllTmpFilesInSourceAndTargetFolder()

		DeleteNamedFileWithRetry(FolderWithSlash(mSourceFolder) & mShortNameDatabaseFileToReserveSpace, 30)
		DeleteNamedFileWithRetry(FolderWithSlash(mTargetFolder) & mShortNameDatabaseFileToReserveSpace, 30)

		DeleteNamedFileWithRetry(FolderWithSlash(mSourceFolder) & SyncOptions.pCurrentOptions.ShortNameDatabaseFile & "_old", 30)
		DeleteNamedFileWithRetry(FolderWithSlash(mTargetFolder) & SyncOptions.pCurrentOptions.ShortNameDatabaseFile & "_old", 30)

		DeleteNamedFileWithRetry(FolderWithSlash(mSourceFolder) & SyncOptions.pCurrentOptions.ShortNameDatabaseFile & "_new", 30)
		DeleteNamedFileWithRetry(FolderWithSlash(mTargetFolder) & SyncOptions.pCurrentOptions.ShortNameDatabaseFile & "_new", 30)

	End Sub

#End Region

#Region "Properties"

	Public ReadOnly Property GetErrorMessage As String

		Get
			Return mErrorMessage
		End Get

	End Property

	Public ReadOnly Property ErrorFound As Boolean

		Get
			Return mErrorFound
		End Get

	End Property

	''' <summary>
	''' True after construction when a new sync entry was created because the two databases shared
	''' none.
	''' </summary>
	Public ReadOnly Property FirstTimeDatabaseIsBeingFilled As Boolean

		Get
			Return mFirstTimeDatabaseIsBeingFilled
		End Get

	End Property

#End Region

#Region "Compress databases"

	''' <summary>
	''' Gzip-compresses DatabaseNameDeCompressed into DatabaseNameCompressed, overwriting it; both
	''' this function and DeCompressDatabaseFile take the compressed name first. It returns False
	''' whenever mErrorFound is set, even by an earlier failure, and LastFunctionCalled records
	''' which stream step threw.
	''' </summary>
	Public Function CompressDatabaseFile(ByVal DatabaseNameCompressed As String, ByVal DatabaseNameDeCompressed As String) As Boolean

		Dim LastFunctionCalled As String = ""

		CompressDatabaseFile = True

		Try

			LastFunctionCalled = "CompressDatabaseFile_9100"
			Using fsInput As System.IO.FileStream = New System.IO.FileStream(DatabaseNameDeCompressed, FileMode.Open, FileAccess.Read, FileShare.Read)

				LastFunctionCalled = "CompressDatabaseFile_9200"
				Using fsOutput As System.IO.FileStream = New System.IO.FileStream(DatabaseNameCompressed, FileMode.Create, FileAccess.ReadWrite, FileShare.Read)

					LastFunctionCalled = "CompressDatabaseFile_9300"
					' The nested Using blocks dispose the GZipStream before fsOutput, which
					' flushes the remaining compressed data into the file.
					Using objGZip As System.IO.Compression.GZipStream = New IO.Compression.GZipStream(fsOutput, IO.Compression.CompressionMode.Compress)

						LastFunctionCalled = "CompressDatabaseFile_9400"
						Dim MyBytes(BYTES_CHUNCK - 1) As Byte
						Dim NumberOfbytesRead As Integer = fsInput.Read(MyBytes, 0, MyBytes.Length)

						While (NumberOfbytesRead > 0)

							objGZip.Write(MyBytes, 0, NumberOfbytesRead)
							NumberOfbytesRead = fsInput.Read(MyBytes, 0, MyBytes.Length)

						End While

					End Using

				End Using

			End Using

		Catch ex As Exception
			mErrorFound = True
			mErrorMessage = GetResourceString("Message0197", MessageWithoutDot(ex.Message), LastFunctionCalled, Nothing)
		End Try

		If mErrorFound Then CompressDatabaseFile = False

	End Function
	''' <summary>
	''' Decompresses a database into DatabaseNameDeCompressed; a missing database returns True with
	''' nothing written. The database is first copied to a temporary file, hidden, read-only and
	''' system are cleared on that copy before it is opened, and the copy is deleted afterward.
	''' </summary>
	Public Function DeCompressDatabaseFile(ByVal DatabaseNameCompressed As String, ByVal DatabaseNameDeCompressed As String) As Boolean

		Dim LastFunctionCalled As String
		Dim ErrorInfo As String
		Dim TempDatabaseNameCompressed As String

		LastFunctionCalled = ""
		DeCompressDatabaseFile = True

		If FileExists(DatabaseNameCompressed) Then

			TempDatabaseNameCompressed = GetTempFileNameEx(False)
			If CopyNamedFile(DatabaseNameCompressed, TempDatabaseNameCompressed, ErrorInfo) = False Then
				mErrorFound = True
				mErrorMessage = GetResourceString("Message0099", DatabaseNameCompressed, TempDatabaseNameCompressed, MessageWithoutDot(ErrorInfo))
				DeCompressDatabaseFile = False
			Else
				SetFileAttributeNotHiddenAndNotReadOnlyAndNotSystem(TempDatabaseNameCompressed)

				Try

					LastFunctionCalled = "DeCompressDatabaseFile_9100"
					Using fsInput As System.IO.FileStream = New System.IO.FileStream(TempDatabaseNameCompressed, FileMode.Open, FileAccess.Read, FileShare.Read)

						LastFunctionCalled = "DeCompressDatabaseFile_9200"
						Using fsOutput As System.IO.FileStream = New System.IO.FileStream(DatabaseNameDeCompressed, FileMode.Create, FileAccess.ReadWrite, FileShare.Read)

							LastFunctionCalled = "DeCompressDatabaseFile_9300"
							' leaveOpen is True, so fsInput is closed by its own Using block
							' rather than by the GZipStream.
							Using objGZip As System.IO.Compression.GZipStream = New IO.Compression.GZipStream(fsInput, IO.Compression.CompressionMode.Decompress, True)

								LastFunctionCalled = "DeCompressDatabaseFile_9400"
								Dim MyBytes(BYTES_CHUNCK - 1) As Byte
								Dim NumberOfbytesRead As Integer = objGZip.Read(MyBytes, 0, MyBytes.Length)

								While (NumberOfbytesRead > 0)

									fsOutput.Write(MyBytes, 0, NumberOfbytesRead)
									NumberOfbytesRead = objGZip.Read(MyBytes, 0, MyBytes.Length)

								End While

							End Using

						End Using

					End Using

				Catch ex As Exception
					mErrorFound = True
					mErrorMessage = GetResourceString("Message0197", MessageWithoutDot(ex.Message), LastFunctionCalled, Nothing)

				End Try

				Call DeleteNamedFileWithRetry(TempDatabaseNameCompressed, 30)

				' As in CompressDatabaseFile, the result follows mErrorFound, so an error from
				' before the call also gives False.
				If mErrorFound Then DeCompressDatabaseFile = False

			End If   ' If CopyNamedFile(DatabaseNameCompressed, TempDatabaseNameCompressed, ErrorInfo) = False Then

		End If   ' If FileExists(DatabaseNameCompressed) Then


	End Function

#End Region

#Region "Load database"
	''' <summary>
	''' Reads a decompressed database into AllFolders and SavedData. Folder lines with the current
	''' sync number become folder records, and the file lines after them become that folder's
	''' records, all flagged as not yet existing. Folder lines with other numbers, and their file
	''' lines, are copied to SavedData unchanged. A missing file or a first line other than the
	''' header loads nothing and still returns True.
	''' </summary>
	Private Function LoadDatabase(ByRef AllFolders As List(Of FOLDER_ENTRY_STRUCTURE), ByVal DatabaseNameDeCompressed As String, ByRef SavedData As List(Of String)) As Boolean

		Dim SeparatorPosition As Integer
		Dim ReadString As String
		' Stays True until the first folder line of the current entry, so file lines before any
		' folder line are kept as saved data.
		Dim FoundSyncNumber As Boolean = True
		Dim CurrentFolder As FOLDER_ENTRY_STRUCTURE
		Dim CurrentFileEntry As FILE_ENTRY_STRUCTURE

		LoadDatabase = False

		' Controleer of database wel aanwezig is
		If FileExists(DatabaseNameDeCompressed) Then

			' Database is there. Try to load it.
			Dim swReader As StreamReader = Nothing

			Try

				swReader = My.Computer.FileSystem.OpenTextFileReader(DatabaseNameDeCompressed)
				ReadString = swReader.ReadLine()

				' Check for valid database
				If ReadString <> "DatabaseFileSyncFolders" Then
					swReader.Close()
					swReader = Nothing

					' Database file is empty

					LoadDatabase = True
					Exit Function
				End If

				ReadString = swReader.ReadLine()

				' Skip the SyncData lines in the database
				While Mid(ReadString, 1, 8) = "SyncData"
					ReadString = swReader.ReadLine()
				End While

				' Process folder and file data
				While ReadString > ""

					If (ReadString.Length >= 3) AndAlso (Mid(ReadString, 1, 3) = "|F|") Then
						' Folder
						SeparatorPosition = NextCharPosition(ReadString, 4, "|")
						' For "|F|5|docs" the separator after the number is at position 5, so the
						' number is Mid(..., 4, 1) = "5" and the folder name starts at position 6.
						' Text that is not a number makes CInt throw, which fails the whole load.
						If CInt(Mid(ReadString, 4, SeparatorPosition - 4)) = mCurrentSyncNumber.SyncNumber Then
							' Add folder to database

							CurrentFolder.RelativeFolderName = Mid(ReadString, SeparatorPosition + 1)
							CurrentFolder.FolderExistsAfterProcessing = False
							CurrentFolder.Files = New List(Of FILE_ENTRY_STRUCTURE)()

							' Appended without a search, relying on the file already listing
							' folders in sorted order as SaveSyncDatabaseToDisk writes them.
							AllFolders.Add(CurrentFolder)
							FoundSyncNumber = False
						Else
							' Data saved. Add it to the collection with saved data

							SavedData.Add(ReadString)
							FoundSyncNumber = True
						End If

					Else

						If FoundSyncNumber Then
							' Data saved. Add it to the collection with saved data

							SavedData.Add(ReadString)

						Else
							' Add file

							CurrentFileEntry = TransformStringToDatabaseElement(ReadString)
							CurrentFileEntry.FileExistsAfterProcessing = False
							' Files go to the last folder added; the folder is a copy, but its
							' Files list is the one stored in AllFolders, so no write-back is
							' needed.
							CurrentFolder = AllFolders.Item(AllFolders.Count - 1)
							CurrentFolder.Files.Add(CurrentFileEntry)
						End If

					End If

					ReadString = swReader.ReadLine()

				End While

				swReader.Close()
				swReader = Nothing

				LoadDatabase = True

			Catch ex As Exception
				If swReader IsNot Nothing Then swReader.Close()
				mErrorFound = True
				mErrorMessage = GetResourceString("Message0180", MessageWithoutDot(ex.Message), Nothing, Nothing)
				LoadDatabase = False
			End Try   ' Try
		Else
			LoadDatabase = True
		End If   ' If FileExists(DatabaseNameDeCompressed) Then
	End Function

#End Region

#Region "Determine current sync number"
	''' <summary>
	''' Finds the sync entry both databases share by walking their GUID-sorted lists in step,
	''' advancing whichever side has the lower GUID text, and takes the first match. If none
	''' matches, a new GUID is created with a number one above the largest seen, appended to both
	''' lists, and the run is flagged as the first filling. Example: source {A:3, B:5} and target
	''' {B:5, C:7} meet at B, so number 5 is used; source {A:3} and target {C:7} share nothing and
	''' give a new entry numbered 8.
	''' </summary>
	Private Function DetermineCurrentSyncNumber(ByVal DatabaseNameDeCompressedSource As String, ByVal DatabaseNameDeCompressedTarget As String) As SYNC_NUMBER_DATA

		' Load all sync numbers from database in the source folder

		Dim BiggestSyncNumberFound As Integer = 0
		Dim SourceFolderSyncNumberPosition As Integer = 0
		Dim TargetFolderSyncNumberPosition As Integer = 0

		Dim SourceFolderSyncNumberData As SYNC_NUMBER_DATA
		Dim TargetFolderSyncNumberData As SYNC_NUMBER_DATA

		Dim SyncNumberFound As Boolean = False

		' Load all the sync numbers from the database in the source folder

		mSourceFolderSyncNumbers = GetSyncNumbers(DatabaseNameDeCompressedSource)

		' Load all the sync numbers from the database in the target folder

		mTargetFolderSyncNumbers = GetSyncNumbers(DatabaseNameDeCompressedTarget)

		' Determine the highest sync number from both lists

		While ((SourceFolderSyncNumberPosition <= mSourceFolderSyncNumbers.Count - 1) Or (TargetFolderSyncNumberPosition <= mTargetFolderSyncNumbers.Count - 1)) And (SyncNumberFound = False)

			If SourceFolderSyncNumberPosition <= mSourceFolderSyncNumbers.Count - 1 Then

				SourceFolderSyncNumberData = mSourceFolderSyncNumbers.Item(SourceFolderSyncNumberPosition)

				If BiggestSyncNumberFound < SourceFolderSyncNumberData.SyncNumber Then BiggestSyncNumberFound = SourceFolderSyncNumberData.SyncNumber

			End If

			If TargetFolderSyncNumberPosition <= mTargetFolderSyncNumbers.Count - 1 Then

				TargetFolderSyncNumberData = mTargetFolderSyncNumbers.Item(TargetFolderSyncNumberPosition)

				If BiggestSyncNumberFound < TargetFolderSyncNumberData.SyncNumber Then BiggestSyncNumberFound = TargetFolderSyncNumberData.SyncNumber

			End If

			' The two sides can be compared only while both have entries left; otherwise the
			' remaining side is stepped through just to update the largest number.
			If (SourceFolderSyncNumberPosition <= mSourceFolderSyncNumbers.Count - 1) And (TargetFolderSyncNumberPosition <= mTargetFolderSyncNumbers.Count - 1) Then

				' Determine the elements that can be found in both lists

				Select Case String.Compare(SourceFolderSyncNumberData.SyncGuid.ToString(), TargetFolderSyncNumberData.SyncGuid.ToString())

					Case Is = -1

						' SourceFolderSyncNumberData has the lowest sync number

						SourceFolderSyncNumberPosition = SourceFolderSyncNumberPosition + 1

					Case Is = 1

						' TargetFolderSyncNumberData has the lowest sync number

						TargetFolderSyncNumberPosition = TargetFolderSyncNumberPosition + 1

					Case Else

						' Sync numbers match

						SyncNumberFound = True
						DetermineCurrentSyncNumber = SourceFolderSyncNumberData

				End Select

			ElseIf (SourceFolderSyncNumberPosition > mSourceFolderSyncNumbers.Count - 1) Then

				' There are only sync numbers left in the target folder
				TargetFolderSyncNumberPosition = TargetFolderSyncNumberPosition + 1

			Else

				' There are only sync numbers left in the source folder
				SourceFolderSyncNumberPosition = SourceFolderSyncNumberPosition + 1

			End If

		End While

		If SyncNumberFound = False Then

			DetermineCurrentSyncNumber.SyncGuid = System.Guid.NewGuid()
			DetermineCurrentSyncNumber.SyncNumber = BiggestSyncNumberFound + 1

			' Appended at the end rather than at its GUID position, so it is written as the last
			' header pair.
			mSourceFolderSyncNumbers.Add(DetermineCurrentSyncNumber)
			mTargetFolderSyncNumbers.Add(DetermineCurrentSyncNumber)
			mFirstTimeDatabaseIsBeingFilled = True

		End If

	End Function
	''' <summary>
	''' Reads the "SyncDataGuid"/"SyncDataNumber" line pairs at the start of a decompressed record
	''' into a list sorted by guid; for a repeated guid the first entry wins. Any error fails the
	''' load as in LoadDatabase. A missing file or header gives an empty list.
	''' </summary>
	Private Function GetSyncNumbers(ByVal DatabaseNameDeCompressed As String) As List(Of SYNC_NUMBER_DATA)

		Dim CurrentSyncNumberData As SYNC_NUMBER_DATA
		Dim SyncNumberPosition As Integer
		Dim swReader As StreamReader = Nothing

		GetSyncNumbers = New List(Of SYNC_NUMBER_DATA)()

		Try
			' Leaving the Try early returns the empty list created above.
			If FileExists(DatabaseNameDeCompressed) = False Then Exit Try
			swReader = My.Computer.FileSystem.OpenTextFileReader(DatabaseNameDeCompressed)

			Dim ReadString As String = swReader.ReadLine()

			If ReadString <> "DatabaseFileSyncFolders" Then
				swReader.Close()
				Exit Try   ' Database file is empty
			End If

			ReadString = swReader.ReadLine()

			While Mid(ReadString, 1, 8) = "SyncData"

				If Mid(ReadString, 9, 4) = "Guid" Then

					' The GUID text starts at position 13, after the 12 characters of
					' "SyncDataGuid"; invalid text makes New Guid throw, and the read fails.
					CurrentSyncNumberData.SyncGuid = New Guid((Mid(ReadString, 13)))

					ReadString = swReader.ReadLine()

					If Mid(ReadString, 1, 8) = "SyncData" Then

						If Mid(ReadString, 9, 6) = "Number" Then

							' The number starts at position 15, after the 14 characters of
							' "SyncDataNumber".
							CurrentSyncNumberData.SyncNumber = CInt(Mid(ReadString, 15))

							' SyncNumberFound returns the sorted insertion point, which keeps the
							' list in GUID order for its binary search and for the merge in
							' DetermineCurrentSyncNumber.
							If SyncNumberFound(GetSyncNumbers, CurrentSyncNumberData.SyncGuid, SyncNumberPosition) = False Then

								GetSyncNumbers.Insert(SyncNumberPosition, CurrentSyncNumberData)

							End If
						End If
					End If
				End If
				ReadString = swReader.ReadLine()
			End While
			swReader.Close()

		Catch ex As Exception
			If swReader IsNot Nothing Then swReader.Close()
			mErrorFound = True
			mErrorMessage = GetResourceString("Message0180", MessageWithoutDot(ex.Message), Nothing, Nothing)
		End Try

	End Function

#End Region

#Region "Convert a string into a database element"

	''' <summary>
	''' Splits a file line at each "|": "a.txt|&lt;date&gt;|1234|abc|" gives name "a.txt", the date
	''' parsed by StringFromFileToDate, length 1234 and hash "abc". A line with no "|" at all
	''' returns a record with default values, and a line without the last "|" gets an empty hash.
	''' </summary>
	Private Function TransformStringToDatabaseElement(ByVal DatabaseLine As String) As FILE_ENTRY_STRUCTURE

		Dim ReadString As String
		Dim SeparatorPosition As Integer
		Dim NewFileEntry As FILE_ENTRY_STRUCTURE

		ReadString = DatabaseLine

		' Determine short file name

		SeparatorPosition = InStr(ReadString, "|", CompareMethod.Binary)
		If SeparatorPosition > 0 Then

			NewFileEntry.ShortFileName = Mid(ReadString, 1, SeparatorPosition - 1)

			' Determine last written date

			ReadString = Mid(ReadString, SeparatorPosition + 1)
			SeparatorPosition = InStr(ReadString, "|", CompareMethod.Binary)
			If SeparatorPosition > 0 Then

				Dim StrLastWrite As String
				StrLastWrite = Mid(ReadString, 1, SeparatorPosition - 1)
				NewFileEntry.LastWriteDateUTC = StringFromFileToDate(StrLastWrite)

			End If

			' Determine file length

			ReadString = Mid(ReadString, SeparatorPosition + 1)
			SeparatorPosition = InStr(ReadString, "|", CompareMethod.Binary)
			If SeparatorPosition > 0 Then

				NewFileEntry.FileLength = CLng(Mid(ReadString, 1, SeparatorPosition - 1))

			End If

			' determine hash value
			ReadString = Mid(ReadString, SeparatorPosition + 1)
			SeparatorPosition = InStr(ReadString, "|", CompareMethod.Binary)
			If SeparatorPosition > 0 Then

				NewFileEntry.HashValue = Mid(ReadString, 1, SeparatorPosition - 1)

			Else
				NewFileEntry.HashValue = ""
			End If

		End If

		TransformStringToDatabaseElement = NewFileEntry

	End Function

#End Region

#Region "Search file and folder"

	''' <summary>
	''' Binary search over the lowercase, sorted folder names using String.CompareTo. On a hit
	''' FoundIndex is the match; on a miss it is where the name would be inserted to keep the order.
	''' In ["a", "c"], "b" checks index 0 (result 1), then index 1 (result -1), and ends with
	''' FoundIndex 1; "d" ends with a last result of 1 and FoundIndex 2; an empty list gives 0.
	''' </summary>
	Private Function FolderFound(ByRef AllFolders As List(Of FOLDER_ENTRY_STRUCTURE), ByVal SearchForFolder As String, ByRef FoundIndex As Integer) As Boolean

		Dim lowerIndex, upperIndex As Integer
		Dim middleIndex As Integer
		Dim searchResult As Integer
		Dim CurrentFolder As FOLDER_ENTRY_STRUCTURE

		lowerIndex = 0
		upperIndex = AllFolders.Count - 1
		middleIndex = 0
		searchResult = -1

		FolderFound = False

		SearchForFolder = SearchForFolder.ToLower

		While lowerIndex <= upperIndex

			' CInt rounds halves to even, so for bounds 1 and 2 the middle is 2 and for 2 and 3 it
			' is also 2; either way it stays between the bounds.
			middleIndex = CInt((lowerIndex + upperIndex) / 2)
			CurrentFolder = AllFolders.Item(middleIndex)

			searchResult = SearchForFolder.CompareTo(CurrentFolder.RelativeFolderName)

			If searchResult = -1 Then
				upperIndex = middleIndex - 1
			ElseIf searchResult = 1 Then
				lowerIndex = middleIndex + 1
			Else
				' Folder found
				FolderFound = True
				FoundIndex = middleIndex
				Exit Function
			End If

		End While

		If (searchResult = -1) Then
			FoundIndex = middleIndex
		Else
			FoundIndex = middleIndex + 1
		End If

	End Function

	''' <summary>
	''' Same search as FolderFound, run over one folder's files by lowercase short name, with the
	''' same insertion-point result on a miss.
	''' </summary>
	Private Function FileFound(ByRef AllFiles As List(Of FILE_ENTRY_STRUCTURE), ByVal SearchForFile As String, ByRef FoundIndex As Integer) As Boolean

		Dim lowerIndex, upperIndex As Integer
		Dim middleIndex As Integer
		Dim searchResult As Integer
		Dim CurrentFile As FILE_ENTRY_STRUCTURE

		lowerIndex = 0
		upperIndex = AllFiles.Count - 1
		middleIndex = 0
		searchResult = -1

		FileFound = False

		SearchForFile = SearchForFile.ToLower

		While lowerIndex <= upperIndex

			middleIndex = CInt((lowerIndex + upperIndex) / 2)
			CurrentFile = AllFiles.Item(middleIndex)
			searchResult = SearchForFile.CompareTo(CurrentFile.ShortFileName)

			If searchResult = -1 Then
				upperIndex = middleIndex - 1
			ElseIf searchResult = 1 Then
				lowerIndex = middleIndex + 1
			Else
				' File part found
				FileFound = True
				FoundIndex = middleIndex
				Exit Function
			End If

		End While

		If (searchResult = -1) Then
			FoundIndex = middleIndex
		Else
			FoundIndex = middleIndex + 1
		End If

	End Function

	''' <summary>
	''' Same search over sync entries using Guid.CompareTo; GetSyncNumbers uses it to insert in GUID
	''' order and to skip repeated GUIDs.
	''' </summary>
	Private Function SyncNumberFound(ByRef SyncNumbers As List(Of SYNC_NUMBER_DATA), ByVal SearchForGuid As Guid, ByRef FoundIndex As Integer) As Boolean

		Dim lowerIndex, upperIndex As Integer
		Dim middleIndex As Integer
		Dim searchResult As Integer

		lowerIndex = 0
		upperIndex = SyncNumbers.Count - 1
		middleIndex = 0
		searchResult = -1

		SyncNumberFound = False

		While lowerIndex <= upperIndex

			middleIndex = CInt((lowerIndex + upperIndex) / 2)
			searchResult = SearchForGuid.CompareTo(SyncNumbers.Item(middleIndex).SyncGuid)

			If searchResult = -1 Then
				upperIndex = middleIndex - 1
			ElseIf searchResult = 1 Then
				lowerIndex = middleIndex + 1
			Else
				SyncNumberFound = True
				FoundIndex = middleIndex
				Exit Function
			End If

		End While

		If (searchResult = -1) Then
			FoundIndex = middleIndex
		Else
			FoundIndex = middleIndex + 1
		End If

	End Function

#End Region

#Region "Set attributes to normal"

	''' <summary>
	''' Clears hidden, read-only and system and keeps every other bit, so Hidden|System|Archive
	''' becomes Archive. Attributes are written only when something changed.
	''' </summary>
	Private Sub SetFileAttributeNotHiddenAndNotReadOnlyAndNotSystem(ByVal FileName As String)

		Dim Attribs As FileAttributes
		Dim NewAttributes As FileAttributes

		Attribs = GetFileAttributes(FileName)
		NewAttributes = Attribs

		NewAttributes = NewAttributes And Not FileAttributes.Hidden
		NewAttributes = NewAttributes And Not FileAttributes.ReadOnly
		NewAttributes = NewAttributes And Not FileAttributes.System

		If NewAttributes <> Attribs Then Win32API.SetFileAttributes(ConvertToUnicodeName(FileName), NewAttributes)

	End Sub

	''' <summary>
	''' Attributes for a new database when none existed before: Normal, combined with whichever of
	''' read-only, hidden and system the options switch on.
	''' </summary>
	Private Function GetDefaultAttributesForDatabaseFile() As FileAttributes

		GetDefaultAttributesForDatabaseFile = FileAttributes.Normal

		If SyncOptions.pCurrentOptions.DatabaseFileAttributeReadOnly = True Then GetDefaultAttributesForDatabaseFile = GetDefaultAttributesForDatabaseFile Or FileAttributes.ReadOnly
		If SyncOptions.pCurrentOptions.DatabaseFileAttributeHidden = True Then GetDefaultAttributesForDatabaseFile = GetDefaultAttributesForDatabaseFile Or FileAttributes.Hidden
		If SyncOptions.pCurrentOptions.DatabaseFileAttributeSystem = True Then GetDefaultAttributesForDatabaseFile = GetDefaultAttributesForDatabaseFile Or FileAttributes.System

	End Function

#End Region

#Region "Handle file locks"

	''' <summary>
	''' Locks a file through a LockedFile entry, one per exact path string. An entry that is still
	''' locked returns True at once; an entry that lost its lock is removed and replaced by a fresh
	''' one, whose SetLock result is returned. Exit For is needed after RemoveAt because the loop
	''' bound was fixed when the loop began.
	''' </summary>
	Private Function SetFileLock(ByVal iFileName As String) As Boolean

		Dim LockSet As Boolean = False

		' Is file already in the collection?
		For PositionLock As Integer = 0 To mLockedFiles.Count - 1

			If mLockedFiles(PositionLock).FileName = iFileName Then

				If mLockedFiles(PositionLock).Locked Then
					Return True
				Else

					' Remove the lock from the list. It will be set again
					mLockedFiles.RemoveAt(PositionLock)
					Exit For
				End If
			End If
		Next

		' Set the lock and add the file to the list of locked files

		mLockedFiles.Add(New LockedFile(iFileName))
		Return mLockedFiles(mLockedFiles.Count - 1).SetLock(False)

	End Function

	''' <summary>
	''' Releases and forgets the lock for this exact path. It returns True only if a held lock was
	''' released, and False when the path was never locked.
	''' </summary>
	Private Function RemoveFileLock(ByVal iFileName As String) As Boolean

		Dim LockRemoved As Boolean = False

		' Is file in list of locked files?

		For PositionLock As Integer = 0 To mLockedFiles.Count - 1
			If mLockedFiles(PositionLock).FileName = iFileName Then

				' Release the file
				If mLockedFiles(PositionLock).Locked Then LockRemoved = mLockedFiles(PositionLock).ReleaseLock()

				' Remove the file from the list of locks
				mLockedFiles.RemoveAt(PositionLock)
				Exit For

			End If
		Next PositionLock

		Return LockRemoved

	End Function

	''' <summary>
	''' Releases every lock still held and empties the list; entries that had already lost their
	''' lock are simply dropped.
	''' </summary>
	Private Sub RemoveAlllFileLocks()

		For PositionLock As Integer = 0 To mLockedFiles.Count - 1
			If mLockedFiles(PositionLock).Locked Then
				' Release the file
				mLockedFiles(PositionLock).ReleaseLock()
			End If
		Next PositionLock

		' Remove the file from the list of locks
		mLockedFiles.Clear()

	End Sub

#End Region

End Class
