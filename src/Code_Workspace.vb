Imports System.Runtime.InteropServices

''' <summary>
''' The mounted workspaces, one slot each (slot 0 is the temporary slot used by set-up and the
''' DPW check), and which one is active.
''' </summary>
Public Module Workspace
    ''' <summary>
    ''' Every WS_ array is declared with upper bound WS_MaxSlots - 1, giving indexes 0 to 100; with
    ''' slot 0 kept as the temporary slot, up to 100 workspaces can be mounted.
    ''' </summary>
    Public Const WS_MaxSlots As Integer = 101

    ''' <summary>
    ''' Starts at 0, the temporary slot, so reads through it hit set-up data until a mounted slot is
    ''' chosen.
    ''' </summary>
    Public Workspace_Current_Index As Integer = 0
    Public Workspace_ActiveFilesystemType As FileSystemCommandType
    Public Workspace_Action As WorkspaceAction
    Public Workspace_DPW_Action As PasswordAction

    ''' <summary>(0) is the document, (k + 1) the content file of history row k.</summary>
    Public WS_history_contentfiles As String()

    ''' <summary>
    ''' Parallel arrays: one workspace's settings sit at the same index in each, so a new
    ''' per-workspace setting needs another array of the same bound.
    ''' </summary>
    Public WS_Name(WS_MaxSlots - 1) As String
    Public WS_ID(WS_MaxSlots - 1) As String
    Public WS_DPW(WS_MaxSlots - 1) As String
    Public WS_DPWHASH(WS_MaxSlots - 1) As String
    Public WS_PathFile(WS_MaxSlots - 1) As String
    Public WS_Storage_License(WS_MaxSlots - 1) As String
    Public WS_SFTP_Root(WS_MaxSlots - 1) As String
    Public WS_CaltaTor_FragmentDirectory1(WS_MaxSlots - 1) As String
    Public WS_CaltaTor_FragmentDirectory2(WS_MaxSlots - 1) As String
    Public WS_CaltaTor_FragmentDirectory3(WS_MaxSlots - 1) As String
    Public WS_CaltaTor_SFTP_Directory1(WS_MaxSlots - 1) As String
    Public WS_CaltaTor_SFTP_Directory2(WS_MaxSlots - 1) As String
    Public WS_CaltaTor_SFTP_Directory3(WS_MaxSlots - 1) As String
    Public WS_CaltaTor_TempDirectory(WS_MaxSlots - 1) As String
    Public WS_CaltaTor_SimplePath(WS_MaxSlots - 1) As String
    ''' <summary>
    ''' Address, user name, password and port come in sets numbered 1 to 3; the port is kept as
    ''' text, not as a number.
    ''' </summary>
    Public WS_sftp_Adress1(WS_MaxSlots - 1) As String
    Public WS_sftp_Adress2(WS_MaxSlots - 1) As String
    Public WS_sftp_Adress3(WS_MaxSlots - 1) As String
    Public WS_sftp_UserName1(WS_MaxSlots - 1) As String
    Public WS_sftp_UserName2(WS_MaxSlots - 1) As String
    Public WS_sftp_UserName3(WS_MaxSlots - 1) As String
    Public WS_sftp_Password1(WS_MaxSlots - 1) As String
    Public WS_sftp_Password2(WS_MaxSlots - 1) As String
    Public WS_sftp_Password3(WS_MaxSlots - 1) As String
    Public WS_sftp_Port1(WS_MaxSlots - 1) As String
    Public WS_sftp_Port2(WS_MaxSlots - 1) As String
    Public WS_sftp_Port3(WS_MaxSlots - 1) As String
    Public WS_StorageSetup_Simple(WS_MaxSlots - 1) As Boolean
    Public WS_CaltaTor_SFTP_UseLocalCache(WS_MaxSlots - 1) As Boolean
    Public WS_Type(WS_MaxSlots - 1) As Workspace_Type
    Public WS_Hoster(WS_MaxSlots - 1) As Workspace_Hoster
    Public WS_FileSystemType(WS_MaxSlots - 1) As FileSystemCommandType
    Public WS_UserManagement(WS_MaxSlots - 1) As UserHandling
    Public WS_Error_Count(WS_MaxSlots - 1) As Long
End Module

''' <summary>What the workspace set-up and password dialogs hand back.</summary>
Public Module Global_TemporaryWorkspaceVariables
    Public ButtonPressed As WorkspaceSetupActions
    Public NameOfWorkspace As String = String.Empty
    Public Password1 As String = String.Empty
    Public Password2 As String = String.Empty
    Public StorageFolderSimpleSetup As String = String.Empty
    Public CaltaTorStorageLicense As String = String.Empty
    Public ListOfKeyFiles As String()
    Public Storagetype As WorkspaceSetupStorageType
End Module

''' <summary>Progress of the running SFTP transfer.</summary>
Public Module FileTransfer
    Public UploadPercentage As Integer
    Public UploadPercentage_previous As Integer
    Public kBperSec As Double
    Public kBperSec_avrg As Double
    Public async_count As Integer
End Module

''' <summary>Results of recent file checks, 1-based, valid for 5 seconds.</summary>
Public Class CacheConsistencyCheck
    ''' <summary>
    ''' Must stay declared above the arrays: shared fields are set in order, and each array is sized
    ''' from count when the class is first used, giving indexes 0 to 100, of which 1 to 100 are
    ''' used. Changing count later does not resize them.
    ''' </summary>
    Public Shared count As Integer = 100
    Public Shared File(count) As String
    Public Shared WorkspaceID(count) As String
    ''' <summary>
    ''' Kept as text, so the five-second age test has to turn it back into a date.
    ''' </summary>
    Public Shared lastCheck_UTC(count) As String
    Public Shared lastResult(count) As String
    Public Shared FileIsHidden(count) As Boolean
    Public Shared res_Repair_flag(count) As Boolean
    Public Shared Check_10_File_reconstruct(count) As Boolean
    Public Shared Check_20_AllSnippets_exist(count) As Boolean
    Public Shared Check_30_Checksum_exist(count) As Boolean
    ''' <summary>
    ''' Each element is Nothing until a list is assigned to that slot.
    ''' </summary>
    Public Shared SnippetPaths(count) As List(Of String)
End Class

''' <summary>The last snippet check, valid for 10 seconds.</summary>
Public Class CacheConsistencySnippets
    ''' <summary>
    ''' Holds one entry only, so a check of another file replaces it.
    ''' </summary>
    Public Shared File As String = String.Empty
    Public Shared WorkspaceID As String = String.Empty
    Public Shared lastCheck_UTC As String = String.Empty
    Public Shared Masterdirectory As String = String.Empty
    Public Shared lastResult As String = String.Empty
    Public Shared FileIsHidden As Boolean
    Public Shared SnippetPaths As List(Of String)
End Class

Public Structure FileWatcherCacheEntry
    ''' <summary>
    ''' Until assigned this is Date.MinValue, so an entry that was never filled looks older than any
    ''' time limit.
    ''' </summary>
    Public lastCheck_UTC As Date
    Public Parameter1 As String
    Public Action As Boolean
End Structure

''' <summary>When the file list, the checked-out list and the tree were last filled.</summary>
Public Class FileWatcherCache
    ''' <summary>
    ''' These are structures held in shared fields, so set their members through the field itself;
    ''' changing a copy taken into a local variable leaves the cache unchanged.
    ''' </summary>
    Public Shared GetFiles As FileWatcherCacheEntry
    Public Shared FillListOfCheckedOutFiles As FileWatcherCacheEntry
    Public Shared GetDirectory As FileWatcherCacheEntry
End Class

Public Structure CacheConsolidatedFileListStruct
    Public relativePath As String
    Public SearchPattern As String
    Public lastUpdate As String
    Public recursive As Boolean
    Public ConsolidatedList As String()
End Structure

Public Module CacheConsolidatedFileList
    Public GlobalForceCacheUpdate As Boolean
    ''' <summary>
    ''' Limit for relPathList; the List grows without bound by itself, so code that adds entries has
    ''' to keep to 50.
    ''' </summary>
    Public Const MaxNumberofCacheEntries As Integer = 50
    ''' <summary>
    ''' Its items are structures: the indexer returns a copy, so an entry is changed by reading it,
    ''' editing the copy and assigning it back to the same index.
    ''' </summary>
    Public relPathList As New List(Of CacheConsolidatedFileListStruct)
End Module

Public Structure UploadQueueStruct
    Public FileSnippet_SourcePathFileAbs As String
    Public FileSnippet_SourcePathAbs As String
    Public CaltaTorDirectory As String
    Public TargetDirectoryRelative As String
    Public TargetDirectoryFileRelative As String
    Public relPathFileMetaname As String
    Public workspaceindex As Integer
    Public ServerNumber As Integer
    Public FileID As ULong
    Public FileUploaded As Boolean
    Public UploadPercent As Integer
End Structure

Public Class UploadQueue
    ''' <summary>
    ''' As with relPathList, FileUploaded and UploadPercent on a queued item only change when the
    ''' edited copy is written back into the list.
    ''' </summary>
    Public Shared FileList As New List(Of UploadQueueStruct)
End Class

''' <summary>What to do when an added file exists already; asked once per add.</summary>
Public Class HandleExistingFiles
    Public Shared ActionActive As Boolean
    Public Shared Action As HandleExistingFilesActions
End Class

Public Structure VersionHistory
    Public FileName As String
    Public Version As Integer
    Public CheckInDate As Date
    Public Editor As String
End Structure

Public Module VersionHistoryOrder
    ''' <summary>Highest version first.</summary>
    Public Function LastVersionFirst(ByVal x As VersionHistory, ByVal y As VersionHistory) As Integer
        ' Comparing y to x instead of x to y reverses the order: versions 1, 3, 2 sort as 3, 2, 1.
        ' Entries with equal versions return 0, and List.Sort does not keep their order.
        Return y.Version.CompareTo(x.Version)
    End Function

    ''' <summary>
    ''' Same result as LastVersionFirst; either fits where a Comparison(Of VersionHistory) is
    ''' expected, such as List.Sort.
    ''' </summary>
    Public Function CompareByVersionOrderFcn(ByVal x As VersionHistory, ByVal y As VersionHistory) As Integer
        Return LastVersionFirst(x, y)
    End Function
End Module

Public Structure UserIdentityRecord_Structure
    Public UIR_FilenameOfUIR As String
    Public UIR_UIROwner As String
    Public UIR_Username As String
    Public UIR_DeviceID As String
    Public UIR_IP_created As String
    Public UIR_IPv4 As String
    Public UIR_IPv6 As String
    Public UIR_MACAdress As String
    Public UIR_WorkspaceID_created As String
    Public UIR_ActivatedBy As String
    Public UIR_UserRights As String
    Public UIR_EncryptedContainerWithFileKey As String
    Public UIR_ActivatedDate As String
    Public UIR_Role As Integer
    Public UIR_Version As Integer
    Public UIR_LastLogin As Date
    Public UIR_Date_created As Date
    Public UIR_Activated As Boolean
    Public UIR_UserPublicKey As Long
    Public UIR_AdminPublicKey As Long
    ''' <summary>
    ''' Left unset this is 0, which the trust level enum marks as not confirmed.
    ''' </summary>
    Public UIR_Trustlevel As CaltaTor_UserTrustLevel
End Structure

''' <summary>
''' Sequential layout keeps the fields in the order written, matching the Windows SHFILEINFO layout
''' the shell fills in; reordering or retyping a field breaks that match.
''' </summary>
<StructLayout(LayoutKind.Sequential)>
Public Structure SHFILEINFO
    Public hIcon As IntPtr
    Public iIcon As Integer
    Public dwAttributes As Integer
    ''' <summary>
    ''' Fixed in-place buffers of 260 and 80 characters; with no CharSet given on the layout they
    ''' marshal as ANSI text.
    ''' </summary>
    <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=260)> Public szDisplayName As String
    <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=80)> Public szTypeName As String
End Structure
