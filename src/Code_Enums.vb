''' <summary>Where a workspace keeps its three storage places; written into workspace files.</summary>
Public Enum FileSystemCommandType
    ''' <summary>
    ''' Each member has its own explicit number, and no two members share one.
    ''' </summary>
    OperatingSystem = 10
    SFTP = 20
    SFTP_via_local = 30
    CaltaTorSQL = 40
    CaltaTorSQL_via_local = 50
    DirectLocalStorage = 60
    FTP = 70
End Enum

Public Enum Workspace_Filesystem
    Type10_SFTP = 10
    Type20_ZIP = 20
    Type40_FILESINCLuiMIXEDLAYOUT = 40
End Enum

Public Enum CaltaTor_Version
    Enterprise = 10
    Professional = 20
    Basic = 30
    Free_for_personal_use = 40
End Enum

Public Enum CaltaTor_FileType
    File_MetaData = 0
    File_ContentData = 10
    UserData = 30
    Workspace = 40
    Masterrecord = 50
End Enum

Public Enum ConsistenceStatus
    Status_OK = 10
    Status_Failed = 11
    Status_OK_AFTER_REPAIR = 12
    Status_Failed_CANBE_REPAIRED = 13
End Enum

Public Enum RootText
    ''' <summary>
    ''' Only the first member has a value; the next two follow on as 2 and 3.
    ''' </summary>
    Show_ClickToMountWorkspace = 1
    Show_WorkspaceLoadedButUserNotActivated
    Show_WorkspaceRootname
End Enum

Public Enum CaltaTor_UserRoles
    Admin = 10
    User = 20
End Enum

Public Enum UserIdentityRoles
    ''' <summary>
    ''' Same numbers as CaltaTor_UserRoles, so a cast through Integer maps Admin to Admin and User
    ''' to User.
    ''' </summary>
    Admin = 10
    User = 20
End Enum

Public Enum UserRightsFormActionsEnum
    save = 1
    cancel
End Enum

''' <summary>0 means not confirmed.</summary>
Public Enum CaltaTor_UserTrustLevel
    ''' <summary>
    ''' No member has the value 0, so a field of this type that was never set holds the unconfirmed
    ''' level; medium follows on as 2.
    ''' </summary>
    high = 1
    medium
End Enum

Public Enum CaltaTorLogType
    Information = 1
    Error_high
End Enum

''' <summary>Indexes into ImageList_Status.</summary>
Public Enum CaltaTor_Color_Bullet_Code
    ''' <summary>
    ''' Values 3 to 6 pick images; the lower indexes of the image list are not named here.
    ''' </summary>
    green = 3
    yellow = 4
    red = 5
    grey = 6
End Enum

''' <summary>Indexes into ImageList1.</summary>
Public Enum ListIcon_Files
    Checkedout = 3
    Locked = 5
End Enum

Public Enum CaltaTor_FileCopies
    Copy1_ContentData = 1
    Copy2_ContentParity = 2
    Copy3_MetadataInfo = 3
End Enum

''' <summary>Rights codes, as stored in a user record.</summary>
Public Enum UserPermission
    CheckOut_Menu = 100
    EditFile_checkin_new_version = 110
    FileOp_Overwrite_delete_file = 120
    ''' <summary>
    ''' Shares code 120 with FileOp_Overwrite_delete_file, so a stored 120 stands for both rights
    ''' and cannot tell them apart.
    ''' </summary>
    FileOp_file_remove = 120
    FileOp_file_add = 140
    Upload_To_WWW = 150
    FolderTree_delete_folder_tree = 300
End Enum

Public Enum HandleExistingFilesActions
    KeepOldIgnoreNew = 1
    ''' <summary>
    ''' The rest follow on: Overwrite 2, Cancel 3, KeepCopy 4.
    ''' </summary>
    Overwrite
    Cancel
    KeepCopy
End Enum

Public Enum Workspace_Type
    SingleUser = 1
    MultiUser = 2
End Enum

Public Enum Workspace_Hoster
    PrivateUser = 1
    CaltaTor = 2
End Enum

Public Enum UserHandling
    Simple = 1
    Advanced = 2
End Enum

Public Enum WorkspaceAction
    CreateNew = 1
    Edit
End Enum

Public Enum WorkspaceSetupActions
    OK = 1
    Cancel
    TakeMeToExpertSetup
End Enum

Public Enum WorkspaceSetupStorageType
    myOwnStorage = 1
    CaltaTorStorage
End Enum

Public Enum PasswordAction
    DPWSet = 1
    DPWVerify
    DPWJustInput
End Enum

Public Enum StorageTabTypeSelectionValues
    ''' <summary>
    ''' Starts at 0 and counts by one: WindowsShare 0, SFTP 1, CaltaTor 2.
    ''' </summary>
    WindowsShare = 0
    SFTP
    CaltaTor
End Enum

Public Enum StorageTabExpertSelectionValues
    Simple = 0
    Expert
End Enum

Public Enum LicenseStatusEnum
    ''' <summary>
    ''' No member is 0, so a status that was never set holds a value with no name here.
    ''' </summary>
    good = 1
    trial
    expired
    cloned
End Enum

Public Enum StorageLicenseStatusEnum
    ''' <summary>
    ''' Invalid is 0, the value a field of this type holds before anything is assigned.
    ''' </summary>
    Invalid = 0
    good
    expired
    GracePeriodExpired
End Enum

Public Enum CryptoAction
    ActionEncrypt = 1
    ActionDecrypt
End Enum
