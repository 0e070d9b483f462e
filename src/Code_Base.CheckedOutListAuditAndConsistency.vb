' Builds the checked-out documents list, writes audit-trail and consistency-check rows into form
' list views, runs consistency checks over one selected file or every file in the workspace, and
' lists files from three store directories through an in-memory cache.
' FillListOfCheckedOutDocuments and ConsistencyCheckHelper both get their files from
' ConsolidatedFileList, which delegates to ConsolidatedFileList_. That function reads and updates
' the shared relPathList cache and clears GlobalForceCacheUpdate after every fresh scan.
' ConsistencyCheck wraps ConsistencyCheckHelper, which stops a full run early once GlobalInterrupt
' is set. WMI-based machine identity helpers and a file lock probe sit alongside.
Imports System.IO
Imports System.Security.Cryptography
Imports System.IO.Path
Imports System.Management
Imports System.Runtime.InteropServices
Imports System.Xml
Imports System.Web
Imports System.Reflection
Imports CaltaTor.Code_FileOperations.FAC
Imports CaltaTor.Workspace
Imports CaltaTor.Code_FileOperations
Imports CaltaTor.Code_XML
Imports CaltaTor.GlobalVariables
Imports CaltaTor.UserLocalData
Imports CaltaTor.CacheConsolidatedFileList
Imports System.Net
Imports DevComponents.DotNetBar



Partial Module Code_Base

    ''' <summary>
    ''' Clears ListView_CheckOutDocuments and adds one five-column row per checkout marker file:
    ''' check-in date, document path, version, owner and author label. The row Tag keeps the raw
    ''' value from StatusFileCheckedOut. ForceCacheUpdate is passed through to the file listing, so
    ''' True forces the marker folder to be rescanned instead of served from relPathList.
    ''' </summary>
    Public Sub FillListOfCheckedOutDocuments(ForceCacheUpdate As Boolean)
        Dim LastOwnerCheckedOutDoc As String = String.Empty
        Dim last_user As String
        Dim last_deviceid As String
        Dim LastCheckInDate As String = String.Empty
        Dim FileDisplayInfosStruct(4) As String
        Dim LastFileName As String = String.Empty
        Dim LastVersion As String = String.Empty
        Dim objMyLstItm As ListViewItem
        Dim xmlContentdata As New XmlDocument()
        Dim OwnerCheckInDocuments As String = String.Empty
        Dim CheckOutUser As String = String.Empty
        Dim relPath As String
        Dim CheckedOutByUser As String
        Dim OwnerCheckInDocument As String = String.Empty
        Dim myLstItm As ListViewItem
        Dim Security As New Code_FileOperations_ZIPSplitMerge.Security
        Dim CheckedOutFiles() As String

        Dim singleLevel As Boolean
        singleLevel = True
        Dim AuthorOfDocument As String = String.Empty

        ' Shows the working state; the matching call after the loop switches the same panel to
        ' "Done".
        Form_InformationPanelSmall.InfoMiniPanel("Fetching checked-out Files", "working", False, False, False, True, True)

        Form_CaltaTor.ListView_CheckOutDocuments.Items.Clear()

        ' The rule number is handed on to ConsolidatedFileList_Count when the three store listings
        ' are merged; the listing is non-recursive, accepts hidden files and only matches the
        ' checkout extension.
        Dim IndexFileListRule As Integer = 1
        CheckedOutFiles = ConsolidatedFileList(IndexFileListRule, False, ".CaltaTor.Checkout", True, "*" & FileExtension_CheckOut, ForceCacheUpdate)

        For Each CheckedOutFile In CheckedOutFiles

            If Not String.IsNullOrEmpty(CheckedOutFile) Then

                ' Only the file name is decrypted, so the store directory and the
                ' ".CaltaTor.Checkout" folder are stripped first.
                CheckedOutFile = GetFileName(CheckedOutFile)

                ' The marker's file name decrypts to the document's relative path. That path is
                ' the displayed name and also the key for Metadata_Read and StatusFileCheckedOut.
                CheckedOutByUser = Security.decryptString(CheckedOutFile)

                CheckedOutFile = CheckedOutByUser

                relPath = CheckedOutFile
                OwnerCheckInDocuments = GetFileName(CheckedOutFile)

                ' Reset per file so a document without readable metadata shows a blank check-in
                ' date, version, owner and author rather than the previous row's values.
                LastVersion = String.Empty
                LastCheckInDate = String.Empty
                LastOwnerCheckedOutDoc = String.Empty
                AuthorOfDocument = String.Empty

                ' ZIP workspaces skip the metadata read, so their rows show only the path and the
                ' author label.
                If Workspace_ActiveFilesystemType <> Workspace_Filesystem.Type20_ZIP Then

                    '' Metadata_Read reads metadata from flat-file, zip or sevenzip
                    ''
                    singleLevel = Metadata_Read(relPath, False, OwnerCheckInDocument, xmlContentdata)


                    If singleLevel = True Then
                        If xmlContentdata.DocumentElement IsNot Nothing Then
                            ' Attributes are assigned one at a time. ItemOf returns Nothing for a
                            ' missing attribute, and the .Value access then throws, which ends
                            ' that node's reads. After the loop each variable therefore holds its
                            ' value from the last child node that got that far, and the values can
                            ' come from different nodes.
                            For SingleNodeCount = 0 To xmlContentdata.DocumentElement.ChildNodes.Count - 1
                                Try
                                    LastFileName = xmlContentdata.DocumentElement.ChildNodes(SingleNodeCount).Attributes.ItemOf("FilenameOfDocument").Value
                                    LastVersion = xmlContentdata.DocumentElement.ChildNodes(SingleNodeCount).Attributes.ItemOf("Version").Value
                                    LastCheckInDate = xmlContentdata.DocumentElement.ChildNodes(SingleNodeCount).Attributes.ItemOf("Date_checkin").Value
                                    LastOwnerCheckedOutDoc = xmlContentdata.DocumentElement.ChildNodes(SingleNodeCount).Attributes.ItemOf("Owner").Value
                                    last_user = xmlContentdata.DocumentElement.ChildNodes(SingleNodeCount).Attributes.ItemOf("last_user").Value
                                    last_deviceid = xmlContentdata.DocumentElement.ChildNodes(SingleNodeCount).Attributes.ItemOf("last_deviceid").Value
                                Catch ex As Exception
                                    ' OwnerCheckInDocument is also the ByRef output of
                                    ' Metadata_Read, so a failed node clears whatever the read
                                    ' returned there.
                                    OwnerCheckInDocument = "" 'when no Meta-data could be fetched...
                                End Try
                            Next

                        End If
                    End If
                End If


                ' A checkout value equal to ThisComputerMACCPU labels the row with Username. Any
                ' other non-Nothing value labels it with OtherUser, and Nothing leaves the author
                ' column blank.
                CheckOutUser = StatusFileCheckedOut(relPath)

                If Not CheckOutUser Is Nothing Then
                    If Not CheckOutUser = ThisComputerMACCPU Then
                        AuthorOfDocument = OtherUser
                    Else
                        AuthorOfDocument = Username

                    End If
                End If

                ' The index order here is the column order of ListView_CheckOutDocuments;
                ' reordering these lines swaps the displayed columns.
                FileDisplayInfosStruct(0) = LastCheckInDate.ToString
                FileDisplayInfosStruct(1) = CheckedOutFile
                FileDisplayInfosStruct(2) = LastVersion
                FileDisplayInfosStruct(3) = LastOwnerCheckedOutDoc
                FileDisplayInfosStruct(4) = AuthorOfDocument


                objMyLstItm = New ListViewItem(FileDisplayInfosStruct)
                myLstItm = Form_CaltaTor.ListView_CheckOutDocuments.Items.Add(objMyLstItm)

                ' Rows added here never carry a Nothing Tag; a missing checkout value is stored as
                ' an empty string.
                If Not CheckOutUser Is Nothing Then
                    myLstItm.Tag = CheckOutUser
                Else
                    myLstItm.Tag = String.Empty
                End If

            End If

        Next


        Form_InformationPanelSmall.InfoMiniPanel("Fetching checked-out Files", "Done", False, False, True, True, True)

    End Sub

    ''' <summary>
    ''' Enumerates WMI Win32_NetworkAdapterConfiguration and keeps the MAC address of the first
    ''' IP-enabled adapter in enumeration order, with colons removed. For example,
    ''' "00:1A:2B:3C:4D:5E" becomes "001A2B3C4D5E". Returns an empty string when no adapter is
    ''' IP-enabled.
    ''' </summary>
    Public Function getMacAddress() As String
        Dim mc As ManagementClass = New ManagementClass("Win32_NetworkAdapterConfiguration")
        Dim moc As ManagementObjectCollection = mc.GetInstances()
        Dim MAC As String
        MAC = String.Empty

        Try
            For Each mo As ManagementObject In moc
                If MAC = String.Empty AndAlso mo("IPEnabled") Then
                    MAC = mo("MacAddress").ToString()
                End If
                ' Every adapter object is disposed after it is inspected, including those
                ' enumerated after the MAC has been found.
                mo.Dispose()
            Next
        Catch e As Exception
            ' Any exception thrown while enumerating replaces the result with a fixed fallback
            ' string instead of propagating.
            Return ("IUBXVCHJAKKJSAJHSZCXNBSVHA")
        End Try

        MAC = MAC.Replace(":", "")
        Return MAC

    End Function

    ''' <summary>
    ''' The returned value is the local DNS host name from Dns.GetHostName.
    ''' </summary>
    Public Function GetIPAddress() As String
        Dim strHostName As String = System.Net.Dns.GetHostName()
        Dim strIPAddress As String = System.Net.Dns.GetHostAddresses(strHostName).ToString()

        Return strHostName

    End Function

    ''' <summary>
    ''' The function name doubles as the result variable: it is filled from ProcessorId of the first
    ''' Win32_Processor instance and left unchanged for later instances. Any failure, including a
    ''' Nothing ProcessorId, returns a fixed fallback string.
    ''' </summary>
    Public Function getCPU_ID() As String
        Try

            getCPU_ID = String.Empty
            Dim mc As ManagementClass = New ManagementClass("Win32_Processor")
            Dim moc As ManagementObjectCollection = mc.GetInstances()

            For Each mo As ManagementObject In moc
                If getCPU_ID = String.Empty Then

                    getCPU_ID = (mo.Properties("ProcessorId").Value.ToString())

                End If
            Next

            Return getCPU_ID


        Catch e As Exception
            Return ("OOKXNCJJJAHSGHAGTQZS")
        End Try

    End Function

    ''' <summary>
    ''' Uses late-bound WMI through GetObject("WinMgmts:") and joins the SerialNumber of every
    ''' Win32_BaseBoard instance with ", ". On any exception it returns a fixed fallback string.
    ''' </summary>
    Public Function SystemSerialNumber() As String

        Try

            Dim objItem As Object
            Dim objCol As Object
            Dim objWMIService As Object = GetObject("WinMgmts:")
            Dim strComputer As String
            strComputer = ""
            objCol = objWMIService.InstancesOf("Win32_BaseBoard")
            For Each objItem In objCol
                strComputer = strComputer & (", " & objItem.SerialNumber)
            Next

            ' Each serial is prefixed with ", ", so the first two characters are cut off. For
            ' example, boards "A1" and "B2" build ", A1, B2", which becomes "A1, B2". With no
            ' boards the result stays empty.
            If strComputer.Length > 0 Then strComputer = strComputer.Substring(2)
            Return strComputer

        Catch e As Exception
            Return ("NNBBMXNMNMNYKJJHDJNX")

        End Try

    End Function

    ''' <summary>
    ''' Opens the file for ReadWrite with FileShare.None and closes it at once. Any exception, not
    ''' only a sharing conflict, makes the result True, so a missing path or denied access is also
    ''' reported as in use.
    ''' </summary>
    Public Function IsFileInUse_Variante1(ByVal sFile As String) As Boolean
        IsFileInUse_Variante1 = False

        '
        ' Try to open the file for exclusive access.
        ' If the file is already open, another process has locked it.
        '
        Try
            Using objStream As New System.IO.FileStream(sFile, System.IO.FileMode.Open, System.IO.FileAccess.ReadWrite, System.IO.FileShare.None)
                ' File accessible -> do nothing
            End Using
            ' File is locked
        Catch objException As Exception
            IsFileInUse_Variante1 = True
        End Try

    End Function

    Private Function IsFileLocked_notinuse(ByVal exception As Exception) As Boolean
        ' Keeps the low 16 bits of the HRESULT, which hold the Win32 error code. For example,
        ' 0x80070020 gives 32 (sharing violation), and 33 is the lock violation code.
        Dim errorCode As Integer = Marshal.GetHRForException(exception) And ((1 << 16) - 1)
        Return errorCode = 32 OrElse errorCode = 33
    End Function

    ''' <summary>
    ''' Adds a row of timestamp, user, action, status and "workspace name:file name" to
    ''' ListView_AuditTrail, unless the duplicate test below finds a matching row.
    ''' </summary>
    Public Sub AuditTrailAddEvent(ByVal Action As String, Status As String, Optional Filename As String = "")

        Dim AuditTrailString(5) As String
        ' Now is stored as culture-formatted text with one-second resolution, and this same text
        ' is compared against existing rows further down.
        AuditTrailString(0) = Now
        AuditTrailString(1) = Username
        AuditTrailString(2) = Action
        AuditTrailString(3) = Status
        AuditTrailString(4) = WS_Name(Workspace_Current_Index) & ":" & Filename

        Dim myLstItm As New ListViewItem(AuditTrailString)

        ' A new row is skipped only when a row whose text in some column begins with the
        ' workspace-qualified file name carries the same timestamp text and action, so the same
        ' event logged twice with an identical timestamp appears once.
        Dim foundItem As ListViewItem = Nothing
        ' The flag is kept as the string "True" or "False" through CStr and read back with CBool.
        Dim ItemFound As String = CStr(False)

        If Form_CaltaTor.ListView_AuditTrail.Items.Count > 0 Then
            If Filename IsNot Nothing Then
                ' This is a prefix search that includes subitems and starts at index 0, so only
                ' the first matching row is examined; a duplicate further down the list is not
                ' found.
                foundItem = Form_CaltaTor.ListView_AuditTrail.FindItemWithText(AuditTrailString(4), True, 0, True)
            End If

            If foundItem IsNot Nothing Then
                ' Column 0 holds the timestamp text and SubItems(2) holds the action, matching the
                ' array indices filled above.
                If foundItem.Text = AuditTrailString(0) AndAlso foundItem.SubItems(2).Text = Action Then
                    ItemFound = CStr(True)
                End If
            End If
        End If

        If CBool(ItemFound) = False Then
            Form_CaltaTor.ListView_AuditTrail.Items.Add(myLstItm)
        End If
    End Sub

    ''' <summary>
    ''' Prefixes "..\" to the file name, maps the status to a label and inserts the row at index 0,
    ''' so the newest result is on top. Every call inserts a row. A status outside the four cases
    ''' leaves the status column Nothing.
    ''' </summary>
    Public Sub ConsistencyCheckAddEvent(ByVal Filename As String, ByVal Status As ConsistenceStatus)
        Dim AuditTrailString(2) As String

        Filename = ".." & "\" & Filename
        AuditTrailString(0) = Filename

        Select Case Status
            Case ConsistenceStatus.Status_OK
                AuditTrailString(1) = "OK"

            Case ConsistenceStatus.Status_OK_AFTER_REPAIR
                AuditTrailString(1) = "OK - fixed"

            Case ConsistenceStatus.Status_Failed_CANBE_REPAIRED
                AuditTrailString(1) = "Inconsistent - can be fixed"

            Case ConsistenceStatus.Status_Failed
                AuditTrailString(1) = "Failed"

        End Select

        Dim myLstItm As New ListViewItem(AuditTrailString)
        Dim foundItem As ListViewItem = Nothing
        Dim ItemFound As String = CStr(False)

        If CBool(ItemFound) = False Then

            Form_Consistency_Check.ConsistencyCheckFiles.Items.Insert(0, myLstItm)

        End If
    End Sub


    ''' <summary>
    ''' Numbering starts at 11 and rises by one per member: the twelve compare levels take 11 to 22,
    ''' and GivenFileonly through MetaFileAndAllContentFiles take 23 to 26.
    ''' </summary>
    Public Enum ConsistencyCheckAction
        VERYEXPENSIVE_Compare_MetaDataContents_VS_DB = 11
        VERYEXPENSIVE_Compare_MetaDataContents_VS_DB_WITHREPAIR
        EXPENSIVE_Compare_MetaDataContents_VS_DB_Hash
        EXPENSIVE_Compare_MetaDataContents_VS_DB_Hash_WITHREPAIR

        MEDIUM_Compare_MetaDataContents_VS_DB
        MEDIUM_Compare_MetaDataContents_VS_DB_WITHREPAIR
        MEDIUM_Compare_MetaDataContents_VS_DB_Hash
        MEDIUM_Compare_MetaDataContents_VS_DB_Hash_WITHREPAIR

        CHEAP_Compare_MetaDataContents_VS_DB
        CHEAP_Compare_MetaDataContents_VS_DB_WITHREPAIR
        CHEAP_Compare_MetaDataContents_VS_DB_Hash
        CHEAP_Compare_MetaDataContents_VS_DB_Hash_WITHREPAIR

        GivenFileonly
        Metafileonly
        MetaFileAndCurrentContentFile
        MetaFileAndAllContentFiles
    End Enum

    ''' <summary>
    ''' Requires an active workspace, meaning an index above zero. Otherwise it shows a message,
    ''' logs a "Failed" audit row and returns False. While the helper runs, Abort is enabled and
    ''' Close is disabled, and both are restored afterwards.
    ''' </summary>
    Public Function ConsistencyCheck(ByVal allFilesInList As Boolean, ByVal show_messageboxes As Boolean, ByRef res_Repair_flag As Boolean, ByVal deeplevel As ConsistencyCheckAction, tryCache As Boolean) As Boolean
        If Not Workspace_Current_Index > 0 Then
            MsgBox("First load a workspace.")
            AuditTrailAddEvent("Consistency check, no workspace active", "Failed", "")
            Return False
        End If

        Form_Consistency_Check.Abort_button.Enabled = True
        Form_Consistency_Check.Close_form_Button.Enabled = False

        Dim AbortClose As Boolean
        Dim _ok As Boolean

        If allFilesInList = True Then
            Dim ALLFilesChecked As Boolean
            ALLFilesChecked = ConsistencyCheckHelper(allFilesInList, show_messageboxes, res_Repair_flag, AbortClose, deeplevel, tryCache)
            _ok = ALLFilesChecked
        Else
            _ok = ConsistencyCheckHelper(allFilesInList, show_messageboxes, res_Repair_flag, AbortClose, deeplevel, tryCache)
        End If

        Form_Consistency_Check.Abort_button.Enabled = False
        Form_Consistency_Check.Close_form_Button.Enabled = True


        Return _ok
    End Function

  
    ''' <summary>
    ''' Chooses the type by extension alone. Metadata extensions are tested first, so an extension
    ''' listed in both groups counts as metadata. Any extension found in neither group also falls
    ''' through to File_MetaData.
    ''' </summary>
    Private Function GetFileType(ByVal [file] As String) As CaltaTor_FileType

        Dim ext As String = GetExtension([file])

        ' check if it is a metadata file
        Select Case (ext)

            Case FileExtension_Metadata_A
                Return CaltaTor_FileType.File_MetaData
            Case FileExtension_Metadata_B
                Return CaltaTor_FileType.File_MetaData
            Case FileExtension_Metadata_C
                Return CaltaTor_FileType.File_MetaData

        End Select

        ' check if it is a contentdata file
        Select Case (ext)
            Case FileExtension_Contentdata_A
                Return CaltaTor_FileType.File_ContentData

            Case FileExtension_Contentdata_B
                Return CaltaTor_FileType.File_ContentData

            Case FileExtension_Contentdata_C
                Return CaltaTor_FileType.File_ContentData

        End Select

        Return CaltaTor_FileType.File_MetaData

    End Function

    ''' <summary>
    ''' Checks either the selected file or every file under the workspace root. Repair follows
    ''' Consistency_Autorepair, and the Repair button stays disabled until the run finishes. The
    ''' result is True only when every checked file passed.
    ''' </summary>
    Private Function ConsistencyCheckHelper(ByVal allfiles As Boolean, ByVal show_messageboxes As Boolean, ByRef res_Repair_flag As Boolean, ByRef AbortClose As Boolean, ByVal DeepLevel_TestMetaAndContentPart As ConsistencyCheckAction, ByVal TryCache As Boolean) As Boolean
        Dim FileListRuleNumber As Integer
        FileListRuleNumber = GetRuleNumberForFileListConsolidation()

        Dim file As String
        Dim _File As String
        Dim Filename As String
        Dim Filetype As CaltaTor_FileType
        Dim fileList() As String
        Dim SelectedItems As ListView.SelectedListViewItemCollection
        Dim item As Object
        Dim selectedSubItem As String
        Dim _ok As Boolean = True

        Dim maxPartitionFailureLevel_Ref As Boolean
        Dim IsMetaDataValid_After_Check As Boolean
        Dim IsContentdataValid_After_Check As Boolean
        Dim integrity_status_file_checksumexistence_ref As Boolean

        ' The same list and XmlDocument are passed to every ConsistencyCheckFileLevel_Main call in
        ' one run, so they accumulate across files.
        Dim filelist_array As List(Of String) = New List(Of String)

        Dim repair As Boolean


        Dim Xml_Workspaces As New XmlDocument()

        ' Cleared first so that an abort left over from an earlier run does not stop this one
        ' immediately.
        GlobalInterrupt = False

        AbortClose = False

        Form_Consistency_Check.Repair_Button.Enabled = False


        If Consistency_Autorepair = True Then
            repair = True
        Else
            repair = False
        End If

        'SINGLE FILE
        If allfiles = False Then

            SelectedItems = Form_CaltaTor.LstFiles.SelectedItems()
            Filename = String.Empty
            selectedSubItem = String.Empty

            ' Each pass overwrites the name, so with several rows selected only the last one is
            ' checked.
            For Each item In SelectedItems
                selectedSubItem = item.subitems(0).text
                Filename = GetActiveRelativePath()
            Next

            If selectedSubItem <> String.Empty Then
                _File = Combine(Filename, selectedSubItem)


                Filetype = GetFileType(_File)

                ' This call passes False as the fifth argument, while the full-list run passes
                ' True.
                _ok = ConsistencyCheckFileLevel_Main(_File, repair, Filetype, DeepLevel_TestMetaAndContentPart, False, maxPartitionFailureLevel_Ref, res_Repair_flag, IsMetaDataValid_After_Check, IsContentdataValid_After_Check, integrity_status_file_checksumexistence_ref, filelist_array, Xml_Workspaces, TryCache)
            End If


            ' With nothing selected no check runs, and the message shows the three flags at their
            ' default False.
            If show_messageboxes = True Then
                MessageBox.Show("Consistency Check Results for: " & selectedSubItem & vbCrLf & vbCrLf & "File can be reconstructed: " & IsMetaDataValid_After_Check & vbCrLf & "All Snippets exist: " & IsContentdataValid_After_Check & vbCrLf & "Checksums exist: " & integrity_status_file_checksumexistence_ref, "CaltaTor - File Analysis", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If


        Else
            'Optional to run checks over ALL files in the list

            fileList = ConsolidatedFileList(FileListRuleNumber, True, "", False, "*", True)

            ' The list comes from a recursive scan of the workspace root with pattern "*" and a
            ' forced cache refresh, so it never reuses a cached listing.
            If fileList.Count > 0 Then

                For Each _File In fileList
                    file = _File

                    Filename = file

                    Select Case Filename
                        Case Is <> String.Empty
                            Filetype = GetFileType(Filename)
                            ' And, not AndAlso, keeps evaluating the check for every file after a
                            ' failure, while one False keeps _ok False for the rest of the run.
                            _ok = ConsistencyCheckFileLevel_Main(Filename, repair, Filetype, DeepLevel_TestMetaAndContentPart, True, maxPartitionFailureLevel_Ref, res_Repair_flag, IsMetaDataValid_After_Check, IsContentdataValid_After_Check, integrity_status_file_checksumexistence_ref, filelist_array, Xml_Workspaces, TryCache) And _ok
                    End Select

                    ' DoEvents lets the form process an Abort click that sets GlobalInterrupt. The
                    ' flag is tested after each file, so a run stops at the next file boundary.
                    System.Windows.Forms.Application.DoEvents()

                    If GlobalInterrupt = True Then
                        AbortClose = True
                        Exit For
                    End If
                Next
            End If
        End If

        Form_Consistency_Check.Repair_Button.Enabled = True
        Return _ok
    End Function

    ''' <summary>
    ''' Returns only the file list; the cache-hit flag from the shared routine is discarded.
    ''' </summary>
    Public Function ConsolidatedFileList(ByVal RuleNumber As Integer, ByVal recursive As Boolean, ByVal relativePath As String, ByVal accept_hidden_files As Boolean, ByVal SearchPattern As String, ByVal ForceCacheUpdate As Boolean) As String()
        Dim Dummy_Variable As Boolean = False
        Return ConsolidatedFileList_(RuleNumber, recursive, relativePath, accept_hidden_files, SearchPattern, ForceCacheUpdate, False, Dummy_Variable)
    End Function

    ''' <summary>
    ''' Only probes the cache and never scans disk, because a miss in probe mode returns at once.
    ''' With ForceCacheUpdate or GlobalForceCacheUpdate set, the lookup is skipped and the result is
    ''' False.
    ''' </summary>
    Public Function ConsolidatedFileListCacheHit(ByVal RuleNumber As Integer, ByVal recursive As Boolean, ByVal relativePath As String, ByVal accept_hidden_files As Boolean, ByVal SearchPattern As String, ByVal ForceCacheUpdate As Boolean) As Boolean
        Dim IsCacheHit As Boolean
        ConsolidatedFileList_(RuleNumber, recursive, relativePath, accept_hidden_files, SearchPattern, ForceCacheUpdate, True, IsCacheHit)
        Return IsCacheHit
    End Function

    ''' <summary>
    ''' Drops every cached listing, so the next ConsolidatedFileList call for any path rescans the
    ''' stores.
    ''' </summary>
    Public Sub PathCacheEmpty()
        relPathList.Clear()
    End Sub

    ''' <summary>
    ''' Returns an empty array when the path is Nothing, no workspace is active or any of the three
    ''' store directories is empty. Otherwise it serves a cached listing or scans the stores, merges
    ''' them through ConsolidatedFileList_Count and sorts the result descending, so {"a","c","b"}
    ''' becomes {"c","b","a"}.
    ''' </summary>
    Public Function ConsolidatedFileList_(ByVal RuleNumber As Integer, ByVal recursive As Boolean, ByVal relativePath As String, ByVal accept_hidden_files As Boolean, ByVal SearchPattern As String, ByVal ForceCacheUpdate As Boolean, ByVal ShowCacheHitONLY As Boolean, ByRef IsCacheHit As Boolean) As String()
        Dim filelist_f1 As List(Of String) = New List(Of String)
        Dim RetArray1() As String
        Dim filelist_f2 As List(Of String) = New List(Of String)
        Dim RetArray2() As String
        Dim filelist_f3 As List(Of String) = New List(Of String)
        Dim RetArray3() As String
        Dim unique_filelist As String()


        If relativePath Is Nothing Then
            filelist_f1.Clear()
            Return filelist_f1.ToArray()
        End If

        If Workspace_Current_Index <= 0 Then
            filelist_f1.Clear()
            Return filelist_f1.ToArray()
        End If

        If CaltaTorDirectory1 = String.Empty Or CaltaTorDirectory2 = String.Empty Or CaltaTorDirectory3 = String.Empty Then
            filelist_f1.Clear()
            Return filelist_f1.ToArray()

        End If

        Dim dirpath1, dirpath2, dirpath3 As String


        ' *************************************
        ' First check if cached file list can be used
        ' *************************************

        If ForceCacheUpdate = False And GlobalForceCacheUpdate = False Then

            ' The key is relativePath plus recursive plus SearchPattern. RuleNumber and
            ' accept_hidden_files are not compared, so the first entry matching the key is
            ' returned whatever those were when it was built.
            For i = 0 To relPathList.Count - 1
                If relativePath = relPathList.Item(i).relativePath Then
                    If recursive = relPathList.Item(i).recursive Then
                        If SearchPattern = relPathList.Item(i).SearchPattern Then
                            IsCacheHit = True
                            Return relPathList.Item(i).ConsolidatedList
                        End If
                    End If
                End If
            Next

        End If

        ' In probe mode a miss ends here with IsCacheHit False and nothing scanned.
        If ShowCacheHitONLY = True Then
            IsCacheHit = False
            filelist_f1.Clear()
            Return filelist_f1.ToArray()
        End If


        ' *************************************
        'No Cache Hit - If no Cache-Hit, calculate the file list ABOVE FUNCTION STOPS AT RETURN for Cache-Hits
        ' *************************************

        If SearchPattern = String.Empty Then
            SearchPattern = "*"
        End If


        'Case Recursive
        If recursive = True Then

            ' Store 1 is always scanned. Store 2 is added for SFTP and mixed layout, and for ZIP
            ' only when store 1 found nothing. Store 3 follows the same test against store 2. For
            ' example, a ZIP workspace with store 1 empty and 5 files in store 2 never scans store
            ' 3; other filesystem types use store 1 only.
            dirpath1 = IO.Path.Combine(CaltaTorDirectory1, relativePath)

            '' Errorhandling when relative path is nonexistent or invalid.
            ''
            Try
                ' When the call throws, filelist_f1 keeps its empty list. The numeric suffixes in
                ' the log messages tell the three stores apart.
                filelist_f1 = GetFilesRecursive(dirpath1, SearchPattern)
            Catch ex As Exception
                SystemLog(ex.Message & " 111", True)
            End Try

            If Workspace_ActiveFilesystemType = Workspace_Filesystem.Type10_SFTP Or Workspace_ActiveFilesystemType = Workspace_Filesystem.Type40_FILESINCLuiMIXEDLAYOUT Or (Workspace_ActiveFilesystemType = Workspace_Filesystem.Type20_ZIP And filelist_f1.Count = 0) Then

                dirpath2 = IO.Path.Combine(CaltaTorDirectory2, relativePath)

                Try
                    filelist_f2 = GetFilesRecursive(dirpath2, SearchPattern)
                Catch ex As Exception
                    SystemLog(ex.Message & " 112", True)
                End Try

                'Despite syncing the remote stores if filelist_f1 was empty we double check if the files are not present in other locations!
                'This is a last way of double-checking...
                If Workspace_ActiveFilesystemType = Workspace_Filesystem.Type10_SFTP Or Workspace_ActiveFilesystemType = Workspace_Filesystem.Type40_FILESINCLuiMIXEDLAYOUT Or (Workspace_ActiveFilesystemType = Workspace_Filesystem.Type20_ZIP And filelist_f2.Count = 0) Then
                    dirpath3 = IO.Path.Combine(CaltaTorDirectory3, relativePath)

                    Try
                        filelist_f3 = GetFilesRecursive(dirpath3, SearchPattern)
                    Catch ex As Exception
                        SystemLog(ex.Message & " 113", True)
                    End Try

                End If
            End If
        Else
            'NON-Recursive

            RetArray1 = Nothing
            RetArray2 = Nothing
            RetArray3 = Nothing

            filelist_f1.Clear()
            filelist_f2.Clear()
            filelist_f3.Clear()

            ' In the top-level-only case, non-ZIP workspaces always merge all three stores. ZIP
            ' workspaces read stores 2 and 3 together, and only when store 1 returned nothing.
            dirpath1 = IO.Path.Combine(CaltaTorDirectory1, relativePath)

            Try
                RetArray1 = FileAccessController_DirectoryGetFiles(dirpath1, SearchPattern, IO.SearchOption.TopDirectoryOnly, Workspace_Current_Index)
                ' AddRange runs only after a successful call, so a failing store contributes no
                ' entries.
                filelist_f1.AddRange(RetArray1)
            Catch ex As Exception
                SystemLog("Consolidated Fileliste " & ex.Message, True)

            End Try

            ''' Add Directories of CaltaTorPath 2 + 3 in case of chosen Filesystem is NOT ARCHIVEBASED!
            '' Add in case of ArchiveBasedSystem: If no files in CaltaTorPath1 then get files of CaltaTorPath 2 AND 3.
            If Workspace_ActiveFilesystemType <> Workspace_Filesystem.Type20_ZIP Or (Workspace_ActiveFilesystemType = Workspace_Filesystem.Type20_ZIP And filelist_f1.Count = 0) Then


                dirpath2 = IO.Path.Combine(CaltaTorDirectory2, relativePath)


                Try
                    RetArray2 = FileAccessController_DirectoryGetFiles(dirpath2, SearchPattern, IO.SearchOption.TopDirectoryOnly, Workspace_Current_Index)
                    filelist_f2.AddRange(RetArray2)
                Catch ex As Exception
                    SystemLog("Consolidated Fileliste " & ex.Message, True)

                End Try

                dirpath3 = IO.Path.Combine(CaltaTorDirectory3, relativePath)


                Try
                    RetArray3 = FileAccessController_DirectoryGetFiles(dirpath3, SearchPattern, IO.SearchOption.TopDirectoryOnly, Workspace_Current_Index)
                    filelist_f3.AddRange(RetArray3)
                Catch ex As Exception
                    SystemLog("Consolidated Fileliste " & ex.Message, True)

                End Try

            End If
        End If


        'Remove HIDDEN files except .CaltaTor.Checkin ...  or specific CaltaTor Directories!
        If Workspace_ActiveFilesystemType = Workspace_Filesystem.Type10_SFTP Then
            ' SFTP, and filesystem types 30 and 50 below, filter hidden entries relative to each
            ' store's own directory; every other type filters relative to SFTP_Root.
            ConsolidatedFileListHelper(filelist_f1, accept_hidden_files, CaltaTorDirectory1)
            ConsolidatedFileListHelper(filelist_f2, accept_hidden_files, CaltaTorDirectory2)
            ConsolidatedFileListHelper(filelist_f3, accept_hidden_files, CaltaTorDirectory3)
        ElseIf Workspace_ActiveFilesystemType = 30 Or Workspace_ActiveFilesystemType = 50 Then
            ConsolidatedFileListHelper(filelist_f1, accept_hidden_files, CaltaTorDirectory1)
            ConsolidatedFileListHelper(filelist_f2, accept_hidden_files, CaltaTorDirectory2)
            ConsolidatedFileListHelper(filelist_f3, accept_hidden_files, CaltaTorDirectory3)
        Else
            ConsolidatedFileListHelper(filelist_f1, accept_hidden_files, SFTP_Root)
            ConsolidatedFileListHelper(filelist_f2, accept_hidden_files, SFTP_Root)
            ConsolidatedFileListHelper(filelist_f3, accept_hidden_files, SFTP_Root)
        End If


        'PROBLEM in these calls is that later (in the CODE) the directory paths are searched for like ..finance/.DrF/* while these here are given back WITH ROOT --> finance/.DrF/test.xls
        '--> this is why in code below the virtual ROOT CODE has to be removeD!

        unique_filelist = ConsolidatedFileList_Count(RuleNumber, filelist_f1, filelist_f2, filelist_f3)

        ''Sort Array Ascending
        System.Array.Sort(unique_filelist)

        ''Reverse Array order to have Descending Order list
        System.Array.Reverse(unique_filelist)

        ' *************************************
        'No cache hit - Store file hits in cache, if file list is not Nothing
        ' *************************************
        If unique_filelist.Length > 0 Then

            ' An entry is stored only for a non-empty result, so empty listings are rescanned on
            ' every call.
            Dim CacheConsolidatedFileListNewEntry As CacheConsolidatedFileListStruct
            CacheConsolidatedFileListNewEntry.SearchPattern = SearchPattern
            CacheConsolidatedFileListNewEntry.relativePath = relativePath
            CacheConsolidatedFileListNewEntry.ConsolidatedList = unique_filelist
            CacheConsolidatedFileListNewEntry.lastUpdate = Now.ToString
            CacheConsolidatedFileListNewEntry.recursive = recursive

            Dim WasCacheEntryUpdated As Boolean
            WasCacheEntryUpdated = False
            For i = 0 To relPathList.Count - 1
                ' A replacement matches on relativePath alone, unlike the lookup. A recursive
                ' listing therefore overwrites a non-recursive entry for the same path, and the
                ' other kind is then rescanned.
                If relPathList.Item(i).relativePath = relativePath Then
                    relPathList.Item(i) = CacheConsolidatedFileListNewEntry
                    WasCacheEntryUpdated = True
                    Exit For
                End If
            Next

            If WasCacheEntryUpdated = False Then
                relPathList.Add(CacheConsolidatedFileListNewEntry)
            End If

            ' *************************************
            ' Store file hits in cache, if file list is not Nothing, if limit is reached, delete oldest entries
            ' *************************************

            Dim relpathlistCopy As List(Of CacheConsolidatedFileListStruct) = New List(Of CacheConsolidatedFileListStruct)


            ' The eviction keeps a running minimum of lastUpdate that starts at now, and collects
            ' each entry older than that minimum. For example, with now at 12:00 and entries at
            ' 10:00, 09:00 and 11:00, the first two are collected and removed and the 11:00 entry
            ' stays.
            Dim lastUpdate As String = Now.ToString
            Dim tmpCopy As List(Of CacheConsolidatedFileListStruct)
            If relPathList.Count > MaxNumberofCacheEntries Then
                For i = 0 To relPathList.Count - 1
                    ' The timestamps are parsed back from culture-formatted text with one-second
                    ' resolution, so an entry stamped in the current second is never collected.
                    If CDate(relPathList.Item(i).lastUpdate) < CDate(lastUpdate) Then
                        lastUpdate = relPathList.Item(i).lastUpdate
                        relpathlistCopy.Add(relPathList.Item(i))
                    End If
                Next

                tmpCopy = relPathList
                relPathList = tmpCopy.Except(relpathlistCopy).ToList()
            End If

        End If

        ' Only a full scan reaches this reset. Cache hits, probe misses and the early empty
        ' returns leave GlobalForceCacheUpdate as it was.
        GlobalForceCacheUpdate = False
        Return unique_filelist

    End Function

End Module
