Public Class GlobalVariables

    ''' <summary>
    ''' This is fixed once, on first access to the class, not per log entry. The format gives 12
    ''' digits, four each for year, two for month, day, hour and minute.
    ''' </summary>
    Public Shared StartDateTime As String = Now.ToString("yyyyMMddHHmm")
    ''' <summary>
    ''' This is evaluated once, on first use of the class, and stays the same for the whole process.
    ''' If the call throws, the type initializer fails and every later access to GlobalVariables
    ''' fails too.
    ''' </summary>
    Public Shared LogRandomAppendix As String = Code_Base.GenerateRandomString(4, False)

    Public Shared SFTP_Root As String = String.Empty
    Public Shared CaltaTorLocalTempWorkingDirectory As String = String.Empty
    Public Shared CaltaTorDirectory1 As String = String.Empty
    Public Shared CaltaTorDirectory2 As String = String.Empty
    Public Shared CaltaTorDirectory3 As String = String.Empty

    Public Shared DPW_HASH As String = String.Empty

    Public Const Consistency_Status_OK_STR = "OK"                                    '10 at beginning of database entry
    Public Const Consistency_Status_FAILED_STR = "Failed"                            '11 at beginning of database entry
    Public Const Consistency_Status_OK_AFTER_REPAIR_STR = "OK - fixed"                            '12 at beginning of database entry
    Public Const Consistency_Status_FAILED_CANBE_REPAIRED_STR = "Inconsistent - can be fixed"         '13 at beginning of database entry
    ''' <summary>
    ''' This is an uninitialised Boolean, so it is False until set.
    ''' </summary>
    Public Shared Consistency_Autorepair As Boolean

    Public Const SFTPDirectory1prefix = "SFTP1"
    Public Const SFTPDirectory2prefix = "SFTP2"
    Public Const SFTPDirectory3prefix = "SFTP3"

    Public Const SFTP_Server_Root_CaltaTor = "data"
    Public Const SFTP_Server_Root_Prefix_Level2 = "CaltaTor_ROOT_"
    Public Const SQL_Database = "workspaces"

    Public Const UploadDirectory1prefix = "SYNC1"
    Public Const UploadDirectory2prefix = "SYNC2"
    Public Const UploadDirectory3prefix = "SYNC3"

    Public Const UploadDirectory1postfix = ".sync1"
    Public Const UploadDirectory2postfix = ".sync2"
    Public Const UploadDirectory3postfix = ".sync3"

    ''' <summary>
    ''' This is a per-user folder whose path depends on the assembly's company, product and version
    ''' attributes. Changing those attributes moves this root.
    ''' </summary>
    Public Shared UploadDirectoryRoot As String = My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData

    Public Const CheckoutDirectory = ".CaltaTor.Checkout"
    Public Const LogFileDirectory = ".CaltaTor.Logfiles"

    Public Shared FileExtension_Metadata_A As String = ".CaltaTorxMA"
    Public Shared FileExtension_Metadata_B As String = ".CaltaTorxMB"
    Public Shared FileExtension_Metadata_C As String = ".CaltaTorxMC"
    Public Shared FileExtension_Contentdata_A As String = ".CaltaTorxCA"
    Public Shared FileExtension_Contentdata_B As String = ".CaltaTorxCB"
    Public Shared FileExtension_Contentdata_C As String = ".CaltaTorxCC"
    Public Shared FileExtension_Userdata_A As String = ".CaltaTorxUA"
    Public Shared FileExtension_Userdata_B As String = ".CaltaTorxUB"
    Public Shared FileExtension_Userdata_C As String = ".CaltaTorxUC"
    Public Shared FileName_Private As String = "Settings"
    Public Shared FileName_SyncGlobal As String = "sync"
    Public Shared DirectoryName_TrashBin As String = "Recycle"
    Public Shared FileExtension_Private As String = ".Private"
    Public Shared FileExtension_CheckOut As String = ".Checkout"
    Public Shared FileExtension_Checksum As String = ".Checksum"
    Public Shared FileExtension_Encrypted As String = ".Encrypted"
    Public Shared FileExtension_Decrypted As String = ".Decrypted"
    Public Shared FileExtension_CaltaTor As String = ".CaltaTor"
    Public Shared FileExtension_Masterrecord As String = ".MxCaltaTor"
    Public Shared FileExtension_Logfile As String = ".LxCaltaTor"
    Public Shared FileExtension_Syncfile As String = ".sync"

    Public Shared CheckSum_FilenameCache As String = ""
    Public Shared CheckSum_ChecksumCache As String = ""

    Public Shared VersionNumber As String = ""         ' 1.242
    Public Shared VersionText As String = ""           ' dev
    Public Shared CaltaTorVersionID As Integer = 1       ' unique random code for the CaltaTor Version used and add up the Version number used for new passwords generated  / SQL field: Integer

    Public Shared CaltaTorFormHeader As String = "CaltaTor® - send, store, share files securely - professional data privacy protection"

    Public Shared CaltaTor_RootText As String = "CaltaTor® - click here to mount a Workspace ... "
    Public Shared CaltaTor_RootTextWorkspace As String = "CaltaTor® Workspace: "
    Public Shared CaltaTor_RootTextWorkspace_Waiting As String = "CaltaTor® User waiting for activation ... "

    Public Shared CaltaTorFormHeaderAuthentication As String = "CaltaTor® - Authentication"
    Public Shared CaltaTorFormHeaderEnterLicense As String = "CaltaTor® - Enter your license key"
    Public Shared CaltaTorFormHeaderAuthenticationInitial As String = "CaltaTor® - Setup a username and password"
    Public Shared CaltaTorFormHeaderEncryptionPassword As String = "CaltaTor® - Enter password"
    Public Shared CaltaTorFormHeaderSetup As String = "CaltaTor® - Workspace setup"
    Public Shared CaltaTorFormHeadernewPassword As String = "CaltaTor® - New password"
    Public Shared CaltaTorFormHeaderAnalyze As String = "CaltaTor® - Analyzing Workspace"
    Public Shared CaltaTorFormHeaderInformationPanel As String = "CaltaTor® - Processing files"
    Public Shared CaltaTorFormHeaderInformationPanel_ReadStatistics As String = "CaltaTor® - Analyzing drives ..."
    Public Shared CaltaTorFormHeaderUserRights As String = "CaltaTor® - Set user privileges"
    ''' <summary>
    ''' Shared initializers run in textual order, so CaltaTorFormHeader must stay above this line to
    ''' be filled in here. The year is fixed when the class is first used, not when the text is
    ''' shown.
    ''' </summary>
    Public Shared CaltaTor_About As String = CaltaTorFormHeader + vbCrLf + vbCrLf + "CaltaTor is a registered Trademark (TM) (R) " + vbCrLf + vbCrLf + "Copyright CaltaTor " + CStr(Now.Year) + vbCrLf + vbCrLf + "http://www.vendor.example"

    Public Shared FileCopyPasteMemory As String = ""
    Public Shared DirectoryCopyPasteMemory As String = ""

    Public Shared FileInfo_FileOnDisplay As String = ""

    ''' <summary>
    ''' Defaults to tab index 1, as the trailing comment says.
    ''' </summary>
    Public Shared MainTabLastHitIndex As Integer = 1 ' filemanager mode

    Public Shared CPW_AllowAccess_Nothing As Integer = 0
    Public Shared CPW_AllowAccess_Setup As Integer = 1
    Public Shared CPW_AllowAccess_FullClient As Integer = 2

    ''' <summary>
    ''' Starts at CPW_AllowAccess_Nothing (0), so no access is granted until code raises it to 1
    ''' (setup) or 2 (full client). These levels are Shared fields, not Const, so their values can
    ''' be reassigned at run time.
    ''' </summary>
    Public Shared CPW_AllowAccess_Status As Integer = CPW_AllowAccess_Nothing ' or CPW_AllowAccess_Setup or CPW_AllowAccess_FullClient

    Public Shared ExitCaltaTor As Boolean = False
    ' Set to True if new CaltaTor password and parts deployed - to cancel other waiting threads when exiting due to exception. 

    Public Shared OtherUser As String = "other user"

    ''' <summary>
    ''' Members are numbered from 0 in declaration order. Appending keeps the existing values, while
    ''' inserting or reordering shifts the numbers of every member after the change.
    ''' </summary>
    Public Enum ShowInformation
        CONSISTENCY_Check_File_level
        CONSISTENCY_Check_Directory_Level
        CONSISTENCY_Check_Workspace_level
        HASH_Directory_level
        HASH_Workspace_level
        READ_Write_TEST_ALL_Drives_filetype
        READ_Write_TEST_ALL_Drives_CaltaTor
        WRITE_ALL_Drives
        READ_ALL_Drives
        ENCRYPT_Directory_level
        DECRYPT_Directory_level
        ENCRYPT_Workspace_level
        DECRYPT_Workspace_level
        CALTATOR_ENCODE_Directory_level
        CALTATOR_DECODE_Directory_level
        CALTATOR_ENCODE_Workspace_level
        SYNC_Workspace_level
        LOG_Workspace_level
        LOG_Directory_level
        LOG_File_level
        REPAIR_File_level
        REPAIR_Directory_level
        REPAIR_Workspace_level
        COMPRESS_Workspace_level
        DECOMPRESS_Workspace_level
        COMPRESS_File_Level
        DECOMPRESS_File_Level


    End Enum

    Public Shared ShowInformationType As ShowInformation             ' to decide what information to be displayed in the information panel

    Public Shared GlobalInterrupt As Boolean  ' set this variable to True will stop the current timer checking DBs and stop scanDirectory which are activated through being synced 

    Public Shared AllowLogFileWrite As Boolean = True
    Public Shared AllowEvents As Boolean = True
    Public Shared AllowPasteFile As Boolean = True
    Public Shared AllowGetFiles As Boolean = True
    Public Shared AllowGetFolder As Boolean = True
    Public Shared AllowUpdateDetails As Boolean = True
    Public Shared AllowWorkspaceActivation As Boolean = True
    Public Shared AllowSearchFileText As Boolean = True
    Public Shared AllowWorkspaceMount As Boolean = True

    Public Shared AllowSearchFileTextLastSearch As String = String.Empty

    Public Shared AllowCallingHome As Boolean = True        'to switch off calling home and automatic syncing through the client application and the macro sheet while the interface is running
    Public Shared AllowConsistencyCheckFileLevel_helper As Boolean = True ' to modify bahaviour of value = 5 in consistency check loading. If False then a certain value reached will exit process and display current status on activation of file
    Public Shared LastKeyHitDateTime As String = Nothing              ' keeps track of the last key hit to trigger HASH and LOG functions or to sync automatically when writing on the WS level

    ''' <summary>
    ''' A size of (3) declares indices 0 to 3, which is four slots for three servers. The same
    ''' applies to the server arrays below.
    ''' </summary>
    Public Shared Sync_message_storage(3) As String         ' an array which stores the current status of the sync process based on the password selected - longer running threads, such as in the case of the automatic hashing function when typing or automatic sync when typing, will trigger messages to the sync messages for other threads to check if there is something to do i.e. if status = . Once done then the function will set the status to * or to x in case it was interrupted or was too slow to complete.

    ''' <summary>
    ''' The IP, port, login and password arrays are read at matching indices, so one index describes
    ''' one server.
    ''' </summary>
    Public Shared CaltaTorStorage_Server_IP(3) As String
    Public Shared CaltaTorStorage_Server_Port(3) As String
    Public Shared CaltaTorStorage_Server_Login(3) As String
    Public Shared CaltaTorStorage_Server_Password(3) As String

    ''' <summary>
    ''' Sizes are held as whole megabytes in a 32-bit Integer, which caps them at 2,147,483,647 MB.
    ''' Fractions of a megabyte are lost.
    ''' </summary>
    Public Shared CaltaTorStorage_SizeTotal_MB As Integer
    Public Shared CaltaTorStorage_SizeUsed_MB As Integer
    Public Shared CaltaTorStorage_isExpired As Integer
    Public Shared CaltaTorStorage_GracePeriodisAlsoExpired As Integer

End Class
