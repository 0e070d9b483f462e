' Records audit log entries and exports them. LogFileAddEntry_main picks a path by the active
' filesystem type. Every path first calls GenerateLogfileHelper, which appends one
' semicolon-separated line to a session file in the local temp directory and copies that file to a
' snapshot. The snapshot then goes to three numbered targets: through LogFileSaver threads for
' SFTP or local folders, or through Code_SyncMySQL for the SQL type. Because the session file only
' grows, each snapshot holds every entry of the session so far, and the three targets hold
' overlapping copies. LogfileExport gathers the logfiles from the three directories, merges them,
' drops duplicates and blank lines, sorts by timestamp and copies the result with a header to the
' clipboard.
Imports System.IO

Module Code_Logfiles

    ''' <summary>
    ''' Entry point for every log write. A _userORsystem_message of 1 marks a user action and any
    ''' other value a system action, and _document_name fills the last field. The SFTP and local
    ''' branches return as soon as their threads have started, so the caller never waits for the
    ''' uploads.
    ''' </summary>
    Public Sub LogFileAddEntry_main(_action As String, _userORsystem_message As Integer, _document_name As String, WorkspaceID As String)

        ' SFTP_via_local and CaltaTorSQL_via_local are not listed here, so they fall into the local
        ' filesystem branch.
        Select Case Workspace_ActiveFilesystemType
            Case FileSystemCommandType.SFTP : LogFileAddEntry_viaSFTP(_action, _userORsystem_message, _document_name, WorkspaceID)
            Case FileSystemCommandType.CaltaTorSQL : LogFileAddEntry_viaSQL(_action, _userORsystem_message, _document_name, WorkspaceID)
            Case Else
                LogFileAddEntry_viaLocalFilesystem(_action, _userORsystem_message, _document_name, WorkspaceID)
        End Select

    End Sub


    ''' <summary>
    ''' Builds one entry, appends it to the session file and refreshes the snapshot copy. It returns
    ''' the snapshot path, or an empty string on any failure, and every caller treats the empty
    ''' string as nothing to upload.
    ''' </summary>
    Private Function GenerateLogfileHelper(_action As String, _userORsystem_message As Integer, _document_name As String, WorkspaceID As String) As String

        Dim IPAddress As String = GetIPAddress()
        Dim MacCpu As String
        Dim LicenseKey As String
        Dim DateTimeNow As String
        Dim UserName As String
        Dim WorkspaceName As String = WS_Name(WorkspaceID)

        ' Now is turned into text in the current culture's default format.
        ' LogEntryTimestampCompare later parses this first field back, so writing and exporting
        ' depend on the same culture settings.
        DateTimeNow = Now
        UserName = UserLocalData.Username
        LicenseKey = LicenseIdentification.LicenseKey
        MacCpu = UserLocalData.ThisComputerMACCPU

        Dim logfileentry As String
        Dim tmpSourceFile As String
        Dim tmpTargetFile As String

        Dim _tmpLogFilePath As String = String.Empty
        Dim _user_or_system_str As String

        ' Only the value 1 yields "user"; 0, 2, -1 or any other number is logged as "system".
        If _userORsystem_message = 1 Then
            _user_or_system_str = "user"
        Else
            _user_or_system_str = "system"
        End If

        '' Eintrag generieren
        logfileentry = DateTimeNow & ";" & UserName & ";" & _user_or_system_str & ";" & IPAddress & ";" & WorkspaceName & ";" & MacCpu & ";" & _action & ";" & _document_name
        ' The trailing newline makes the next AppendAllText start on a fresh line. The eight
        ' fields line up, in order, with the eight header columns that LogfileExport writes.
        logfileentry = logfileentry & vbNewLine

        ''User logfile

        tmpTargetFile = StartDateTime
        ' The session base name is StartDateTime, an underscore and LogRandomAppendix, so all
        ' entries of one run go to one file. For example, the values A and B give the base A_B.
        tmpTargetFile = tmpTargetFile & "_" & LogRandomAppendix

        ' The snapshot name differs only by an extra underscore before the extension. With base
        ' A_B and extension E, the session file is A_BE and the snapshot is A_B_E.
        tmpSourceFile = Path.Combine(CaltaTorLocalTempWorkingDirectory, tmpTargetFile & FileExtension_Logfile)   ''Targetfile has no .tmp extension, because that gets picked up for syncing and will cause problems on the LAUFWERK
        tmpTargetFile = Path.Combine(CaltaTorLocalTempWorkingDirectory, tmpTargetFile & "_" & FileExtension_Logfile)   ''Targetfile has no .tmp extension, because that gets picked up for syncing and will cause problems on the LAUFWERK

        Try
            ' AppendAllText creates the session file on the first entry and appends on later
            ' calls, so the file keeps every entry of the session.
            File.AppendAllText(tmpSourceFile, logfileentry)
            ' The old snapshot is removed first because File.Copy without an overwrite flag throws
            ' when the target already exists.
            If System.IO.File.Exists(tmpTargetFile) Then FileNuke(tmpTargetFile, 1)
            System.IO.File.Copy(tmpSourceFile, tmpTargetFile)
            ' Only the snapshot path is returned, and every caller uploads this copy, which holds
            ' all entries of the session so far.
            _tmpLogFilePath = tmpTargetFile
        Catch ex As Exception
            '' want to catch this error but just ignore
            _tmpLogFilePath = ""
        End Try

        ' An empty result means the append, the delete or the copy threw. If only the copy failed,
        ' the entry is still in the session file and travels with the next successful snapshot.
        Return _tmpLogFilePath

    End Function

    ''' <summary>
    ''' SQL path. The same snapshot is handed to Code_SyncMySQL.Thread_UploadToMySQL once per
    ''' fragment directory 1 to 3, named by its file name under the logfile subdirectory of that
    ''' directory.
    ''' </summary>
    Private Sub LogFileAddEntry_viaSQL(_action As String, _userORsystem_message As Integer, _document_name As String, WorkspaceID As String)


        ''Start log generation
        '' Eintrag generieren
        Dim _tmpLogFilePath As String = GenerateLogfileHelper(_action, _userORsystem_message, _document_name, WorkspaceID)

        Dim DynamicIndex As Integer
        Dim sfa As FileSystemCommandType
        Dim tmp_LogFileDirectory As String
        Dim tmp_LogFileName As String
        Dim tmp_LogFileNameFull As String

        ' Upload is skipped when the helper returned an empty path or when WorkspaceID is not
        ' above zero.
        If _tmpLogFilePath <> String.Empty And WorkspaceID > 0 Then

            ''upload to MySQL
            '' File1
            tmp_LogFileDirectory = IO.Path.Combine(WS_CaltaTor_FragmentDirectory1(WorkspaceID), ".CaltaTor.Logfiles")
            ' The stored name is the snapshot's own file name, so one session maps to one name per
            ' directory. For example, A_B_E ends up as A_B_E in the logfile subdirectory of
            ' fragment directory 1.
            tmp_LogFileName = IO.Path.GetFileName(_tmpLogFilePath)
            tmp_LogFileNameFull = IO.Path.Combine(tmp_LogFileDirectory, tmp_LogFileName)
            sfa = FAC.GetStorageTypeAndNicePath(tmp_LogFileNameFull, DynamicIndex, WorkspaceID)

            ' The first argument selects target 1. The two blocks below repeat the same steps with
            ' fragment directories 2 and 3 and targets 2 and 3.
            Code_SyncMySQL.Thread_UploadToMySQL(1, WorkspaceID, _tmpLogFilePath, tmp_LogFileNameFull)


            '' File2
            tmp_LogFileDirectory = IO.Path.Combine(WS_CaltaTor_FragmentDirectory2(WorkspaceID), ".CaltaTor.Logfiles")
            tmp_LogFileName = IO.Path.GetFileName(_tmpLogFilePath)
            tmp_LogFileNameFull = IO.Path.Combine(tmp_LogFileDirectory, tmp_LogFileName)
            sfa = FAC.GetStorageTypeAndNicePath(tmp_LogFileNameFull, DynamicIndex, WorkspaceID)

            Code_SyncMySQL.Thread_UploadToMySQL(2, WorkspaceID, _tmpLogFilePath, tmp_LogFileNameFull)


            '' File3
            tmp_LogFileDirectory = IO.Path.Combine(WS_CaltaTor_FragmentDirectory3(WorkspaceID), ".CaltaTor.Logfiles")
            tmp_LogFileName = IO.Path.GetFileName(_tmpLogFilePath)
            tmp_LogFileNameFull = IO.Path.Combine(tmp_LogFileDirectory, tmp_LogFileName)
            sfa = FAC.GetStorageTypeAndNicePath(tmp_LogFileNameFull, DynamicIndex, WorkspaceID)

            Code_SyncMySQL.Thread_UploadToMySQL(3, WorkspaceID, _tmpLogFilePath, tmp_LogFileNameFull)

        End If

    End Sub


    ''' <summary>
    ''' SFTP path. It builds the snapshot, then starts one LogFileSaver thread per server number, so
    ''' the three servers are written in parallel and the caller does not wait.
    ''' </summary>
    Private Sub LogFileAddEntry_viaSFTP(_action As String, _userORsystem_message As Integer, _document_name As String, WorkspaceID As String)


        Dim IPAddress As String = GetIPAddress()
        Dim MacCpu As String
        Dim LicenseKey As String
        Dim DateTimeNow As String
        Dim UserName As String
        Dim WorkspaceName As String = WS_Name(WorkspaceID)

        DateTimeNow = Now
        UserName = UserLocalData.Username
        LicenseKey = LicenseIdentification.LicenseKey
        MacCpu = UserLocalData.ThisComputerMACCPU


        ''Start log generation
        '' Eintrag generieren
        Dim _tmpLogFilePath As String = GenerateLogfileHelper(_action, _userORsystem_message, _document_name, WorkspaceID)
        ''Upload asynchronously
        If _tmpLogFilePath = String.Empty Then Exit Sub
        ' The threads are started but never joined. Errors inside them are caught in LogFileSaver,
        ' so this Try only covers creating and starting them.
        Try

            ' All three savers get the same snapshot path; server numbers 1, 2 and 3 select the
            ' workspace's three SFTP credential sets.
            Dim _LogfileSaver1 As New LogFileSaver(_tmpLogFilePath, WorkspaceID, 1)
            Dim _LogfileSaver2 As New LogFileSaver(_tmpLogFilePath, WorkspaceID, 2)
            Dim _LogfileSaver3 As New LogFileSaver(_tmpLogFilePath, WorkspaceID, 3)

            Dim _thread1 As New Threading.Thread(AddressOf _LogfileSaver1.LogFileAddEntrySFTP)
            Dim _thread2 As New Threading.Thread(AddressOf _LogfileSaver2.LogFileAddEntrySFTP)
            Dim _thread3 As New Threading.Thread(AddressOf _LogfileSaver3.LogFileAddEntrySFTP)

            _thread1.Start()
            _thread2.Start()
            _thread3.Start()

        Catch ex As Exception
        End Try

        ' LastLogWrite records when the uploads were started, not when they finished. The early
        ' exit above skips it when generation failed.
        UserLocalData.LastLogWrite = Now()

    End Sub


    ''' <summary>
    ''' Local path. The flow matches the SFTP path, but each thread copies the snapshot into the
    ''' logfile subdirectory of its own fragment directory.
    ''' </summary>
    Private Sub LogFileAddEntry_viaLocalFilesystem(_action As String, _userORsystem_message As Integer, _document_name As String, WorkspaceID As String)


        ''Start log generation

        Dim IPAddress As String = GetIPAddress()
        Dim MacCpu As String
        Dim LicenseKey As String
        Dim DateTimeNow As String
        Dim UserName As String
        Dim WorkspaceName As String = WS_Name(WorkspaceID)
        Dim _tmpLogFilePath As String = String.Empty

        DateTimeNow = Now
        UserName = UserLocalData.Username
        LicenseKey = LicenseIdentification.LicenseKey
        MacCpu = UserLocalData.ThisComputerMACCPU


        '' Eintrag generieren
        _tmpLogFilePath = GenerateLogfileHelper(_action, _userORsystem_message, _document_name, WorkspaceID)

        '' quit if file not found or other errors occured during generation
        If _tmpLogFilePath = String.Empty Then Exit Sub

        ''Upload asynchronously
        Try

            ' Server numbers 1, 2 and 3 select fragment directories 1, 2 and 3 in
            ' LogFileAddEntryLocalFilesystem.
            Dim _LogfileSaver1 As New LogFileSaver(_tmpLogFilePath, WorkspaceID, 1)
            Dim _LogfileSaver2 As New LogFileSaver(_tmpLogFilePath, WorkspaceID, 2)
            Dim _LogfileSaver3 As New LogFileSaver(_tmpLogFilePath, WorkspaceID, 3)

            Dim _thread1 As New Threading.Thread(AddressOf _LogfileSaver1.LogFileAddEntryLocalFilesystem)
            Dim _thread2 As New Threading.Thread(AddressOf _LogfileSaver2.LogFileAddEntryLocalFilesystem)
            Dim _thread3 As New Threading.Thread(AddressOf _LogfileSaver3.LogFileAddEntryLocalFilesystem)

            _thread1.Start()
            _thread2.Start()
            _thread3.Start()

        Catch ex As Exception
        End Try

        UserLocalData.LastLogWrite = Now()

    End Sub


#Region "LogFileSaver"


    ''' <summary>
    ''' Holds what one upload of a snapshot to one numbered target needs. Each instance is run on
    ''' its own thread through one of its two public methods, and the SFTP method disposes the
    ''' instance's client when it finishes.
    ''' </summary>
    Public Class LogFileSaver

        Dim _TargetPathFile As String
        Dim _SourcePathFile As String
        Dim _ServerNumber As String
        Dim _WorkspaceID As Integer
        ''' <summary>
        ''' A client is created for every instance, including instances that only make local copies.
        ''' </summary>
        Dim _sftp As New KellermanSoftware.NetSFtpLibrary.SFTP("YOUR_LICENSE_USER", "YOUR_LICENSE_KEY")


        ''' <summary>
        ''' TargetPathFile is the local snapshot to send. ServerNumber 1 or 2 picks that target, and
        ''' any other value picks the third.
        ''' </summary>
        Public Sub New(ByVal TargetPathFile As String, ByVal WorkspaceID As Integer, ServerNumber As Integer)
            _TargetPathFile = TargetPathFile
            _WorkspaceID = WorkspaceID
            _ServerNumber = ServerNumber
        End Sub

        Public Sub LogFileAddEntrySFTP()

            Try
                Dim FileNameLocal As String

                Try

                    ' Server number 1 or 2 loads that set of host, user name, password and port
                    ' for the workspace, and any other number uses set 3. Integer.Parse throws on
                    ' port text that is not a number, and the inner Catch swallows it.
                    Select Case _ServerNumber
                        Case 1
                            _sftp.HostAddress = WS_sftp_Adress1(_WorkspaceID)
                            _sftp.UserName = WS_sftp_UserName1(_WorkspaceID)
                            _sftp.Password = WS_sftp_Password1(_WorkspaceID)
                            _sftp.Port = Integer.Parse(WS_sftp_Port1(_WorkspaceID))
                        Case 2
                            _sftp.HostAddress = WS_sftp_Adress2(_WorkspaceID)
                            _sftp.UserName = WS_sftp_UserName2(_WorkspaceID)
                            _sftp.Password = WS_sftp_Password2(_WorkspaceID)
                            _sftp.Port = Integer.Parse(WS_sftp_Port2(_WorkspaceID))
                        Case Else
                            _sftp.HostAddress = WS_sftp_Adress3(_WorkspaceID)
                            _sftp.UserName = WS_sftp_UserName3(_WorkspaceID)
                            _sftp.Password = WS_sftp_Password3(_WorkspaceID)
                            _sftp.Port = Integer.Parse(WS_sftp_Port3(_WorkspaceID))
                    End Select


                    ' With overwriting off, a file that already exists on the server is handled by
                    ' the ResumeUploadFile branch below. No key file or passphrase is set, so the
                    ' login relies on the password loaded above.
                    _sftp.OverwriteFiles = False
                    _sftp.OverwriteReadOnlyFiles = False
                    _sftp.SshKeyFile = ""
                    _sftp.SshPassphrase = ""

                    ''check if .CaltaTor.Logfiles Directory exists, if not then create it on the server
                    _sftp.CurrentDirectory = Path.Combine(WS_SFTP_Root(_WorkspaceID), ".CaltaTor.Logfiles")
                    ' If the logfile subdirectory is missing, the client moves to the workspace
                    ' root, creates the subdirectory there and then enters it.
                    If _sftp.DirectoryExists(_sftp.CurrentDirectory) = False Then
                        _sftp.CurrentDirectory = WS_SFTP_Root(_WorkspaceID)
                        _sftp.CreateDirectory(".CaltaTor.Logfiles")

                        ''Jump into directory
                        _sftp.CurrentDirectory = Path.Combine(WS_SFTP_Root(_WorkspaceID), ".CaltaTor.Logfiles")
                    End If

                    ''Final upload on server
                    FileNameLocal = Path.GetFileName(_TargetPathFile)

                    ' FileExists gets the bare name, which resolves against the current directory
                    ' set above. The local snapshot only grows by appended entries, so a remote
                    ' file with the same name holds an earlier, shorter state of it.
                    If _sftp.FileExists(FileNameLocal) = True Then
                        _sftp.ResumeUploadFile(_TargetPathFile, FileNameLocal)
                    Else
                        _sftp.UploadFile(_TargetPathFile, FileNameLocal)
                    End If

                Catch ex As Exception
                    ' Failures are swallowed; the message is only kept in a local variable.
                    Dim failstring As String = ex.Message
                End Try


            Finally
                ' Disconnect and Dispose run even after a failure, so no connection stays open for
                ' a log entry.
                _sftp.Disconnect()
                _sftp.Dispose()
            End Try

        End Sub

        ''' <summary>
        ''' Copies the snapshot into the logfile subdirectory of the chosen fragment directory and
        ''' creates that subdirectory if needed. Any failure is swallowed by the inner Catch.
        ''' </summary>
        Public Sub LogFileAddEntryLocalFilesystem()


            Try

                Dim TargetPathLogfilesFile As String
                Dim TargetPathLogfilesDirectory As String
                Dim TargetPathLogfilesFilename As String


                Try

                    Select Case _ServerNumber
                        Case 1
                            TargetPathLogfilesDirectory = Path.Combine(WS_CaltaTor_FragmentDirectory1(_WorkspaceID), ".CaltaTor.Logfiles")
                        Case 2
                            TargetPathLogfilesDirectory = Path.Combine(WS_CaltaTor_FragmentDirectory2(_WorkspaceID), ".CaltaTor.Logfiles")
                        Case Else
                            TargetPathLogfilesDirectory = Path.Combine(WS_CaltaTor_FragmentDirectory3(_WorkspaceID), ".CaltaTor.Logfiles")
                    End Select

                    TargetPathLogfilesFilename = Path.GetFileName(_TargetPathFile)
                    ' The copy keeps the snapshot's name, so one session writes to the same file,
                    ' for example A_B_E, in each fragment directory.
                    TargetPathLogfilesFile = Path.Combine(TargetPathLogfilesDirectory, TargetPathLogfilesFilename)

                    If Directory.Exists(TargetPathLogfilesDirectory) = False Then Directory.CreateDirectory(TargetPathLogfilesDirectory)
                    ' The target is replaced as a whole by the latest snapshot. The snapshot is read
                    ' in one go: if the next entry cuts or deletes it meanwhile, the read throws.
                    If File.Exists(TargetPathLogfilesFile) = True Then File.Delete(TargetPathLogfilesFile)

                    File.WriteAllBytes(TargetPathLogfilesFile, File.ReadAllBytes(_TargetPathFile))


                Catch ex As Exception
                    Dim failstring As String = ex.Message
                End Try

            Finally

            End Try

        End Sub

    End Class


#End Region


#Region "Audit"

    ''' <summary>
    ''' Audit export. It disables the export button, checks permission, reads every listed logfile
    ''' from the three locations, then builds the clipboard text. The button is re-enabled both on a
    ''' refused permission and after a normal run.
    ''' </summary>
    Public Sub LogfileExport()


        ''Get the list of files from the CaltaTor Directories

        '' File1
        Dim _filelist1 As New List(Of String)
        Dim _filearray1 As String()

        '' File2
        Dim _filelist2 As New List(Of String)
        Dim _filearray2 As String()

        '' File3
        Dim _filelist3 As New List(Of String)
        Dim _filearray3 As String()

        Dim _consolidated_log_export_string As String

        ' In the remote-read branch, lines shorter than 18 characters are dropped. For example, a
        ' 10-character fragment is skipped and an 18-character line is kept.
        Dim TimestampLengthComparer As Integer = 18

        _filearray1 = Nothing
        _filearray2 = Nothing
        _filearray3 = Nothing

        '' Clear lists
        _filelist1.Clear()
        _filelist2.Clear()
        _filelist3.Clear()

        ''Security check, Permission check

        Form_CaltaTor.Audit_Export_Button.Enabled = False

        Form_InformationPanelSmall.InfoMiniPanel("Confirming user", "working", True, False, False, True, False)
        ' Permission 490 must be confirmed for the local user. On refusal the button is restored,
        ' the panel is cleared and nothing is read.
        If UserPermissions_helper_confirmpermission(UserIdentityRecord.LocalUser, 490, True, False) = False Then
            Form_CaltaTor.Audit_Export_Button.Enabled = True
            Form_InformationPanelSmall.InfoMiniPanel("", "", True, True, False, False, False)
            Exit Sub
        End If
        Form_InformationPanelSmall.InfoMiniPanel("Confirming user", "OK", True, False, True, True, False)



        ''get all files
        ''document directory1
        Form_InformationPanelSmall.InfoMiniPanel("Reading log file list", "working", True, False, False, True, False)

        Dim _CaltaTorLogfiles As String = ".CaltaTor.Logfiles"
        Dim tmpDirectory As String
        Dim _SearchpatternConsolidated As String = "*" & FileExtension_Logfile

        tmpDirectory = Path.Combine(CaltaTorDirectory1, _CaltaTorLogfiles)
        Try
            ' Each directory is listed on its own. If one listing throws, the error is logged and
            ' that list stays empty, so the export goes on with the other two.
            _filearray1 = FAC.FileAccessController_DirectoryGetFiles(tmpDirectory, _SearchpatternConsolidated, SearchOption.TopDirectoryOnly, Workspace_Current_Index)
            _filelist1.AddRange(_filearray1)
        Catch ex As Exception
            SystemLog("Consolidated Fileliste " & ex.Message, True)
        End Try

        ''document directory2
        tmpDirectory = Path.Combine(CaltaTorDirectory2, _CaltaTorLogfiles)

        Try
            _filearray2 = FAC.FileAccessController_DirectoryGetFiles(tmpDirectory, _SearchpatternConsolidated, SearchOption.TopDirectoryOnly, Workspace_Current_Index)
            _filelist2.AddRange(_filearray2)
        Catch ex As Exception
            SystemLog("Consolidated Fileliste " & ex.Message, True)
        End Try

        ''document directory3
        tmpDirectory = Path.Combine(CaltaTorDirectory3, _CaltaTorLogfiles)

        Try
            _filearray3 = FAC.FileAccessController_DirectoryGetFiles(tmpDirectory, _SearchpatternConsolidated, SearchOption.TopDirectoryOnly, Workspace_Current_Index)
            _filelist3.AddRange(_filearray3)
        Catch ex As Exception
            SystemLog("Consolidated Fileliste " & ex.Message, True)
        End Try

        ''extract the consolidated listing
        Dim ConsolidatedListAll As String() = Nothing
        ' The three lists are passed together with 1 to ConsolidatedFileList_Count. Its array of
        ' names drives the read loop below, which skips empty names.
        ConsolidatedListAll = ConsolidatedFileList_Count(1, _filelist1, _filelist2, _filelist3)
        Form_InformationPanelSmall.InfoMiniPanel("Reading log file list", "done", True, False, True, True, False)

        Form_InformationPanelSmall.InfoMiniPanel("Reading logfile entries", "working", True, False, False, True, False)

        ''Read with FAC
        ''Read logfiles
        Dim _tmp_logfilecontent_nonunique As New List(Of String)
        Dim _tmp_logfilecontent_unique As New List(Of String)


        ''open file(s)

        Dim entries As Integer = 0
        Dim StreamReader As System.IO.StreamReader
        Dim line As String
        Dim _tmp_filename As String
        Dim _tmp_SourcePath As String
        Dim _tmp_content As String
        Dim _tmp_content_array As String()

        _tmp_logfilecontent_nonunique.Clear()

        For Each DocumentName As String In ConsolidatedListAll
            If DocumentName <> String.Empty Then
                _tmp_filename = DocumentName
                ' Remote and SQL types read the listed name from all three fragment directories
                ' through FAC. Any other type opens the listed entry directly as a local path.
                Select Case WS_FileSystemType(Workspace_Current_Index)

                    Case FileSystemCommandType.SFTP, FileSystemCommandType.SFTP_via_local, FileSystemCommandType.CaltaTorSQL, FileSystemCommandType.CaltaTorSQL_via_local
                        _tmp_SourcePath = SmartPathCombine(WS_CaltaTor_FragmentDirectory1(Workspace_Current_Index), _tmp_filename)
                        ' All three copies are read and joined. Entries present in more than one
                        ' copy are dropped as duplicates below.
                        _tmp_content = FAC.FileAccessController_TextFileReader(_tmp_SourcePath, Workspace_Current_Index)
                        _tmp_SourcePath = SmartPathCombine(WS_CaltaTor_FragmentDirectory2(Workspace_Current_Index), _tmp_filename)
                        _tmp_content = _tmp_content & vbNewLine & FAC.FileAccessController_TextFileReader(_tmp_SourcePath, Workspace_Current_Index)
                        _tmp_SourcePath = SmartPathCombine(WS_CaltaTor_FragmentDirectory3(Workspace_Current_Index), _tmp_filename)
                        _tmp_content = _tmp_content & vbNewLine & FAC.FileAccessController_TextFileReader(_tmp_SourcePath, Workspace_Current_Index)

                        _tmp_content_array = Split(_tmp_content, vbNewLine)

                        For Each line In _tmp_content_array
                            ' entries counts every split line, whether it is kept or not, and the
                            ' panel shows the running count.
                            If line <> String.Empty And line.Length >= TimestampLengthComparer Then
                                _tmp_logfilecontent_nonunique.Add(line)
                            End If
                            entries = entries + 1
                            Form_InformationPanelSmall.InfoMiniPanel("Reading logfile entries", entries.ToString, True, False, True, True, False)
                        Next

                    Case Else
                        ' The loop adds one final Nothing once ReadLine reaches the end of the
                        ' file. RemoveAll below removes it together with any blank lines.
                        StreamReader = IO.File.OpenText(_tmp_filename)
                        line = StreamReader.ReadLine

                        If line Is Nothing Then
                        Else
                            ''read line into list
                            _tmp_logfilecontent_nonunique.Add(line)
                        End If
                        '' read rest of the file
                        While line IsNot Nothing
                            line = StreamReader.ReadLine
                            _tmp_logfilecontent_nonunique.Add(line)
                            entries = entries + 1
                            Form_InformationPanelSmall.InfoMiniPanel("Reading logfile entries", entries.ToString, True, False, True, True, False)
                        End While
                        StreamReader.Close()

                End Select

            End If
        Next

        ' Distinct keeps the first occurrence of each exact line. An entry found in several copies
        ' or snapshots therefore appears once, while lines that differ in any character all stay.
        _tmp_logfilecontent_unique = _tmp_logfilecontent_nonunique.Distinct.ToList

        ''Remove empty entries
        _tmp_logfilecontent_unique.RemoveAll(Function(str) String.IsNullOrWhiteSpace(str))

        _consolidated_log_export_string = "Date Time;" &
            "User Name;" &
            "Origin;" &
            "Client Account Name;" &
            "Workspace;" &
            "Client ID;" &
            "Action;" &
            "Document"

        ''Sort by timestamp
        Try
            ' Each comparison reads the text before the first semicolon as a date in the current
            ' culture and compares the dates. A line whose timestamp cannot be read sorts first,
            ' by its text. If the sort throws, the catch below replaces the whole export with the
            ' error line.
            _tmp_logfilecontent_unique.Sort(Function(x, y) LogEntryTimestampCompare(x, y))
            ' The header is inserted after sorting, so it stays the first line.
            _tmp_logfilecontent_unique.Insert(0, _consolidated_log_export_string)
        Catch ex As Exception
            ' After a sort error only two lines remain: the error line, then the header below it.
            _tmp_logfilecontent_unique.Clear()
            _tmp_logfilecontent_unique.Insert(0, _consolidated_log_export_string)
            _tmp_logfilecontent_unique.Insert(0, "error reading logfile")
        End Try


        Dim export_string As String = Nothing
        Dim LogItem As String

        For Each LogItem In _tmp_logfilecontent_unique
            ' export_string starts as Nothing, which & treats as empty text, and each non-empty
            ' item gets a trailing newline.
            If LogItem <> String.Empty Then export_string = export_string & LogItem & vbNewLine
        Next
        Form_InformationPanelSmall.InfoMiniPanel("", "", True, True, False, False, False)
        ' False means the clipboard data is not kept after the application exits.
        Clipboard.SetDataObject(export_string, False)
        MsgBox("Report pasted to Clipboard")

        Form_CaltaTor.Audit_Export_Button.Enabled = True

    End Sub

    ''' <summary>
    ''' Orders two entries by the date in their first field and, when the dates are equal, by
    ''' ordinal text, so the result does not depend on input order. For example, two lines from the
    ''' same second that continue with ;u1 and ;u2 sort the u1 line first. Two lines without a
    ''' readable date both get MinValue and fall back to the text order.
    ''' </summary>
    Private Function LogEntryTimestampCompare(x As String, y As String) As Integer
        Dim dx, dy As DateTime
        ' TryParse leaves DateTime.MinValue where the text is no date.
        DateTime.TryParse(x.Split(";"c)(0), dx)
        DateTime.TryParse(y.Split(";"c)(0), dy)
        If dx <> dy Then Return dx.CompareTo(dy)
        Return String.CompareOrdinal(x, y)
    End Function


#End Region

End Module
