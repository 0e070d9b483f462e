' Builds consolidated views of a workspace kept in three storage directories, and copies the
' active folder's documents to the desktop. ConsolidatedFileList_Count tallies the entries of
' three source lists and keeps those that meet the rule's thresholds, with
' ConsolidatedFileList_CountHelper checking the other two tallies. ConsolidatedFileListHelper
' rewrites a raw file listing in place into relative base names and blanks entries that are not
' metadata or checkout files. ConsolidatedFolderList merges the subfolders found under the three
' directories into one sorted list of relative names without duplicates. DropToDesktop_Directory
' walks a consolidated file list, reads each document's version metadata and copies one version
' into a timestamped desktop folder.
Imports System.Net.Mail
Imports System.Net.Mime
Imports System.Web
Imports System.IO
Imports System.Security.Cryptography

Imports System.Xml

Partial Module Code_Base


#Region "File Viewer"

    ''' <summary>
    ''' Returns the distinct non-blank entries that satisfy RuleNumber across three source lists. An
    ''' entry must occur at least MinFileCount times in one list, and the helper must then confirm
    ''' it in the other two. Matching is exact and case-sensitive because the dictionaries use the
    ''' default string comparer.
    ''' </summary>
    Public Function ConsolidatedFileList_Count(ByVal RuleNumber As Integer, ByVal list1 As List(Of String), ByVal list2 As List(Of String), ByVal list3 As List(Of String)) As String()
        ' One tally per source list, mapping each entry's text to the number of times it occurs in
        ' that list.
        Dim foundLines1 As New Dictionary(Of String, Integer)
        Dim foundLines2 As New Dictionary(Of String, Integer)
        Dim foundLines3 As New Dictionary(Of String, Integer)

        Dim FileList1 As New List(Of String)
        Dim fileList2 As New List(Of String)
        Dim countflag As Boolean
        Dim MinCountDrives, MinFileCount As Integer

        ' Rule 1 accepts any entry seen once. Rule 2 needs two occurrences and a helper threshold
        ' of 2. Every other value, including 0 or a negative number, needs two occurrences and a
        ' helper threshold of 3.
        Select Case RuleNumber
            Case 1 : MinFileCount = 1 : MinCountDrives = 1
            Case 2 : MinFileCount = 2 : MinCountDrives = 2
            Case Else : MinFileCount = 2 : MinCountDrives = 3
        End Select

        ' Shortcut: with fewer raw entries than MinFileCount times MinCountDrives, no entry can
        ' qualify. For example, rule 3 needs at least 2*3 = 6 entries in total. Blank entries
        ' still count toward this total.
        If list1.Count + list2.Count + list3.Count < (MinFileCount * MinCountDrives) Then
            Return fileList2.ToArray
        End If

        For Each newline In list1
            ' Whitespace-only entries are ignored, but the key keeps any surrounding spaces, so "
            ' a" and "a" are tallied separately.
            If Not Trim(newline) = String.Empty Then
                If foundLines1.ContainsKey(newline) Then
                    foundLines1(newline) += 1
                Else
                    foundLines1(newline) = 1
                End If
            End If
        Next

        For Each newline In list2
            If Not Trim(newline) = String.Empty Then
                If foundLines2.ContainsKey(newline) Then
                    foundLines2(newline) += 1
                Else
                    foundLines2(newline) = 1
                End If
            End If
        Next

        For Each newline In list3
            If Not Trim(newline) = String.Empty Then
                If foundLines3.ContainsKey(newline) Then
                    foundLines3(newline) += 1
                Else
                    foundLines3(newline) = 1
                End If
            End If
        Next

        ' Each list serves as the starting list in turn, so an entry that qualifies from several
        ' lists is added more than once. Distinct below collapses these.
        For Each lineKey In foundLines1.Keys
            countflag = False
            If foundLines1(lineKey) >= MinFileCount Then
                If ConsolidatedFileList_CountHelper(MinCountDrives, lineKey, foundLines2, foundLines3) = True Then
                    FileList1.Add(lineKey)
                End If
            End If
        Next

        For Each lineKey As String In foundLines2.Keys
            countflag = False
            If foundLines2(lineKey) >= MinFileCount Then
                If ConsolidatedFileList_CountHelper(MinCountDrives, lineKey, foundLines1, foundLines3) = True Then
                    FileList1.Add(lineKey)
                End If
            End If
        Next

        For Each lineKey As String In foundLines3.Keys
            countflag = False
            If foundLines3(lineKey) >= MinFileCount Then
                If ConsolidatedFileList_CountHelper(MinCountDrives, lineKey, foundLines1, foundLines2) = True Then
                    FileList1.Add(lineKey)
                End If
            End If
        Next

        fileList2 = FileList1.Distinct.ToList

        Return fileList2.ToArray

    End Function

    ''' <summary>
    ''' Decides whether lineKey, already found in the starting list, is confirmed by the other two
    ''' tallies. The counter starts at 1 for the starting list and rises by one for each other list
    ''' holding the key at least MinCountDrives times. The result is True exactly when the counter
    ''' reaches MinCountDrives. Trace for 3: counts 3 in A and 4 in B give 1, 2, 3, True; counts 3
    ''' in A and 2 in B stop at 2, False. With 1 the result is always True.
    ''' </summary>
    Private Function ConsolidatedFileList_CountHelper(ByVal MinCountDrives As Integer, ByVal lineKey As String, ByVal foundLinesA As Dictionary(Of String, Integer), ByVal foundLinesB As Dictionary(Of String, Integer)) As Boolean
        Dim countflag As Boolean = False
        Dim counter_including_first_hit As Integer = 1

        Try
            ' A key absent from the tally makes the indexer throw KeyNotFoundException, which is
            ' caught and treated as not found.
            If foundLinesA(lineKey) >= MinCountDrives Then
                countflag = True
                counter_including_first_hit += 1
            End If
        Catch ex As Exception

        End Try


        ' The second list is consulted while the counter is still below the threshold, so the
        ' counter can reach 3.
        If counter_including_first_hit < MinCountDrives Then
            Try
                If foundLinesB(lineKey) >= MinCountDrives Then
                    countflag = True
                    counter_including_first_hit += 1
                End If
            Catch ex As Exception

            End Try
        End If

        ' Together with the next check, this makes the result depend only on the counter and not
        ' on whether an individual list matched.
        If countflag = True And counter_including_first_hit < MinCountDrives Then
            countflag = False
        End If

        If counter_including_first_hit >= MinCountDrives Then
            countflag = True
        End If


        Return countflag
    End Function

    ''' <summary>
    ''' Replaces each item in place with its path relative to ReferenceDirectory, minus the last
    ''' extension. Dropped entries become String.Empty instead of being removed, so the list keeps
    ''' its length and order. A Nothing list is left unchanged.
    ''' </summary>
    Private Sub ConsolidatedFileListHelper(ByRef list As List(Of String), ByVal accept_hidden_files As Boolean, ByVal ReferenceDirectory As String)

        Dim extension, extension2, line, filename, pathname As String

        If IsNothing(list) = True Then Exit Sub
        For i As Integer = 0 To list.Count - 1
            Dim addfile As Boolean = True

            ' check for hidden files
            If accept_hidden_files = False Then
                ' When hidden files are rejected, an exception while checking the workspace's file
                ' system type drops the entry and writes an audit event.
                Try
                    If WS_FileSystemType(Workspace_Current_Index) = FileSystemCommandType.SFTP Then
                        line = list(i)
                        addfile = True
                    Else
                        line = list(i)
                        addfile = True

                    End If
                Catch ex As Exception
                    addfile = False
                    AuditTrailAddEvent("Get Attributes", "FAILED", "#439")
                End Try

            End If

            If addfile = True Then
                extension = System.IO.Path.GetExtension(list(i))
                ' Replace removes every occurrence of the directory plus separator and is
                ' case-sensitive. The leading-dot test below therefore looks at the first
                ' character of the relative path: "sub\.x" is not caught, but ".x" is.
                filename = Replace(list(i), ReferenceDirectory & IO.Path.DirectorySeparatorChar, String.Empty)
                ' Keeps only the first 17 characters (the length of ".CaltaTor.Checkout") so a flag
                ' file name can be matched by its prefix.
                filename = Microsoft.VisualBasic.Left(filename, ".CaltaTor.Checkout".Length)
                ' A relative path starting with a dot is kept only when it is the checkout flag
                ' file. Its prefix must match the flag name ignoring case, and its extension must
                ' equal the checkout extension.
                If Microsoft.VisualBasic.Left(filename, 1) = "." Then

                    If filename.ToLower = ".CaltaTor.Checkout".ToLower And extension.ToLower = GlobalVariables.FileExtension_CheckOut.ToLower Then

                    Else
                        addfile = False
                    End If
                End If


            End If

            If addfile = True Then

                ' The same prefix removal as above, now stored back so the entry becomes relative.
                list(i) = Replace(list(i), ReferenceDirectory & IO.Path.DirectorySeparatorChar, String.Empty)
                line = list(i)


                pathname = System.IO.Path.GetDirectoryName(line)
                filename = System.IO.Path.GetFileNameWithoutExtension(line)
                extension = System.IO.Path.GetExtension(line)

                ' Removes the last extension, so "Docs\plan.pdf" followed by a metadata extension
                ' becomes "Docs\plan.pdf". At the top level GetDirectoryName gives an empty
                ' string, and Combine returns the name alone.
                list(i) = System.IO.Path.Combine(pathname, filename)


                ' A checksum file carries one extension more, so a second one is stripped and the
                ' inner extension decides whether the entry is kept. "Docs\plan.pdf" with a
                ' metadata extension and then the checksum extension also ends as "Docs\plan.pdf".
                If extension.ToLower = GlobalVariables.FileExtension_Checksum.ToLower Then
                    filename = System.IO.Path.GetFileNameWithoutExtension(list(i))
                    list(i) = System.IO.Path.Combine(pathname, filename)
                    extension = System.IO.Path.GetExtension(filename)
                End If

                ' Only entries whose deciding extension is one of the three metadata extensions or
                ' the checkout extension survive, compared ignoring case. All other entries are
                ' blanked.
                If extension.ToLower = GlobalVariables.FileExtension_Metadata_A.ToLower Or extension.ToLower = GlobalVariables.FileExtension_Metadata_B.ToLower Or extension.ToLower = GlobalVariables.FileExtension_Metadata_C.ToLower Or extension.ToLower = GlobalVariables.FileExtension_CheckOut.ToLower Then


                Else

                    list(i) = String.Empty

                End If

            Else ' NOT addfile
                list(i) = String.Empty
            End If
        Next

    End Sub

    ''' <summary>
    ''' Returns the sorted union of the subfolder names found under relativePath in the three
    ''' storage directories, each made relative to its own directory. A folder present in only one
    ''' directory is still included, and folders present in several are merged. If any of the three
    ''' directories is unset, an empty array is returned.
    ''' </summary>
    Public Function ConsolidatedFolderList(ByVal recursive As Boolean, ByVal relativePath As String, ByVal accept_hidden_folders As Boolean) As String()

        Dim filename As String
        Dim totalfiles1 As Long
        Dim filesasfound1, filesasfound2, filesasfound3 As Long

        Dim outputlist As New List(Of String)
        Dim folderListDrive1() As String
        Dim fileListDrive1 As New List(Of String)
        Dim folderListDrive2() As String
        Dim fileListDrive2 As New List(Of String)
        Dim folderListDrive3() As String
        Dim fileListDrive3 As New List(Of String)

        Dim localpath As String

        If GlobalVariables.CaltaTorDirectory1 = String.Empty Or GlobalVariables.CaltaTorDirectory2 = String.Empty Or GlobalVariables.CaltaTorDirectory3 = String.Empty Then
            outputlist.Clear()
            Return outputlist.ToArray
        End If


        Dim searchopt As System.IO.SearchOption


        If recursive Then
            searchopt = System.IO.SearchOption.AllDirectories
        Else
            searchopt = System.IO.SearchOption.TopDirectoryOnly
        End If

        searchopt = System.IO.SearchOption.TopDirectoryOnly

        outputlist.Clear()

        fileListDrive1.Clear()
        fileListDrive2.Clear()
        fileListDrive3.Clear()

        'sorting not mandatory since distinct part will randomize order anyway.

        localpath = SmartPathCombine(GlobalVariables.CaltaTorDirectory1, relativePath)

        ' Directory 1 results go straight into outputlist, which later forms the base of the
        ' union. A listing error is logged, and the method continues with whatever was gathered.
        Try
            folderListDrive1 = FAC.FileAccessController_DirectoryGetDirectories(localpath, "*", searchopt, Workspace_Current_Index)
            outputlist.AddRange(folderListDrive1)
        Catch ex As Exception
            SystemLog(ex.Message & " 114 Consolidated Filelist", True)
        End Try


        ' Directories 2 and 3 are listed only for local, SFTP or FTP storage. For any other type,
        ' the result comes from directory 1 alone.
        If Workspace_ActiveFilesystemType = FileSystemCommandType.DirectLocalStorage Or Workspace_ActiveFilesystemType = FileSystemCommandType.SFTP Or Workspace_ActiveFilesystemType = FileSystemCommandType.FTP Then

            localpath = SmartPathCombine(GlobalVariables.CaltaTorDirectory2, relativePath)
            Try
                folderListDrive2 = FAC.FileAccessController_DirectoryGetDirectories(localpath, "*", searchopt, Workspace_Current_Index)

                fileListDrive2.AddRange(folderListDrive2)
            Catch ex As Exception
                SystemLog(ex.Message & " 115 Consolidated Filelist", True)
            End Try

            localpath = SmartPathCombine(GlobalVariables.CaltaTorDirectory3, relativePath)
            Try
                folderListDrive3 = FAC.FileAccessController_DirectoryGetDirectories(localpath, "*", searchopt, Workspace_Current_Index)

                fileListDrive3.AddRange(folderListDrive3)
            Catch ex As Exception
                SystemLog(ex.Message & " 116 Consolidated Filelist", True)

            End Try
        End If


        ' The hidden-attribute check needs the full path, so it runs before the prefix is
        ' stripped. Hidden folders and folders whose name starts with a dot are blanked. Removing
        ' directory 1's root plus separator then makes the same folder on every directory yield
        ' the same relative string.
        For i As Integer = 0 To outputlist.Count - 1
            If IsNothing(outputlist(i)) = False Then

                If FAC.FileAccessController_DirectoryGetAttributes_Hidden(outputlist(i)) Then

                    outputlist(i) = String.Empty

                End If


                filename = System.IO.Path.GetFileName(outputlist(i))

                If Microsoft.VisualBasic.Left(filename, 1) = "." Or filename.ToLower = ".CaltaTor.Checkout" Then

                    outputlist(i) = String.Empty

                End If

                outputlist(i) = Replace(outputlist(i), GlobalVariables.CaltaTorDirectory1 & IO.Path.DirectorySeparatorChar, String.Empty)


            End If
        Next
        ' The same filtering for directory 2, stripping its own root so its entries line up with
        ' those from directory 1.
        For i As Integer = 0 To fileListDrive2.Count - 1
            If IsNothing(fileListDrive2(i)) = False Then

                If FAC.FileAccessController_DirectoryGetAttributes_Hidden(fileListDrive2(i)) Then

                    fileListDrive2(i) = String.Empty

                End If


                filename = System.IO.Path.GetFileName(fileListDrive2(i))
                If Microsoft.VisualBasic.Left(filename, 1) = "." Or filename.ToLower = ".CaltaTor.Checkout" Then


                    fileListDrive2(i) = String.Empty

                End If


                fileListDrive2(i) = Replace(fileListDrive2(i), GlobalVariables.CaltaTorDirectory2 & IO.Path.DirectorySeparatorChar, String.Empty)

            End If
        Next

        ' The same filtering for directory 3, stripping its own root.
        For i As Integer = 0 To fileListDrive3.Count - 1
            If IsNothing(fileListDrive3(i)) = False Then

                If FAC.FileAccessController_DirectoryGetAttributes_Hidden(fileListDrive3(i)) Then

                    fileListDrive3(i) = String.Empty


                End If


                filename = System.IO.Path.GetFileName(fileListDrive3(i))
                If Microsoft.VisualBasic.Left(filename, 1) = "." Or filename.ToLower = ".CaltaTor.Checkout" Then

                    fileListDrive3(i) = String.Empty


                End If


                fileListDrive3(i) = Replace(fileListDrive3(i), GlobalVariables.CaltaTorDirectory3 & IO.Path.DirectorySeparatorChar, String.Empty)

            End If
        Next


        ' Union removes duplicates with the default case-sensitive string comparison, so folders
        ' differing only in case stay separate. All blanked entries collapse into one empty
        ' string, which is filtered out below.
        Dim unionlist1 = outputlist.Union(fileListDrive2)
        totalfiles1 = unionlist1.LongCount
        Dim unionlist2 = unionlist1.Union(fileListDrive3)
        totalfiles1 = unionlist2.LongCount

        filesasfound1 = outputlist.Count
        filesasfound2 = fileListDrive2.Count
        filesasfound3 = fileListDrive3.Count

        'OK, now we really can sort the lines.
        Dim returnArray = unionlist2.Where(Function(s) Not String.IsNullOrEmpty(s)).ToArray

        ' Array.Sort on strings orders them with the current culture's comparison.
        Array.Sort(returnArray)


        Return returnArray


    End Function

#End Region


#Region "DropToDesktop"

    ''' <summary>
    ''' Copies one version of each document in the active folder into a new desktop folder named
    ''' after the workspace and the current time, mirroring the folder structure below the active
    ''' folder. Returns False when a precondition fails, the user cancels or interrupts, or no
    ''' desktop path is available; otherwise returns True. All early exits happen before the tab
    ''' control is disabled, so nothing needs restoring on those paths.
    ''' </summary>
    Public Function DropToDesktop_Directory() As Boolean
        Dim DTD_rawfile, DesktopPath, DesktopFilename, DesktopSubdirectory, DesktopFullPath, tempstring, PreviousTempstring, extension As String
        Dim TotalFileCount As Long
        Dim CurrentFileCount As Long
        Dim i, j As Integer
        Dim RuleNumber As Integer
        Dim CurrentVersionHistory As VersionHistory
        Dim VersionHistoryList As List(Of VersionHistory)
        Dim Owner As String, CheckinDate As Date
        Dim Version As Integer

        Dim datestring As String = String.Empty
        Dim metadatafile As String = String.Empty
        Dim checkoutPath As String, CheckoutFilename As String = String.Empty
        Dim tempfilelist() As String
        Dim localLongFilename As String

        Dim localfilename_metadata As String
        Dim localfilename As String = String.Empty
        Dim NewTempWorkingDirectoryName As String
        Dim xmlDoc As New XmlDocument
        Dim VersionHistoryMaxCount As Long
        Dim DropOK As Boolean = True
        VersionHistoryList = New List(Of VersionHistory)
        Dim relativebasepath, relativechildpath As String
        Dim RefDir, ActiveDirectory, LongFilename As String

        RuleNumber = GetRuleNumberForFileListConsolidation()

        If Form_CaltaTor.ListView_CheckOutDocuments.Items.Count > 0 Then
            ' Any answer to this message differs from DialogResult.None, so whenever checked-out
            ' documents are listed, the drop stops here.
            If MessageBox.Show("Some documents are checked-out. Check-in all Documents first, then Drop to Desktop. ", "CaltaTor - Backup", MessageBoxButtons.OK, MessageBoxIcon.Information) <> Windows.Forms.DialogResult.None Then
                Return False
            End If
        End If

        If Workspace_Current_Index <= 0 Then
            MsgBox("First load a workspace.")
            AuditTrailAddEvent("Drop Folder to Desktop, no workspace active", "Failed", "")
            Return False
        End If


        ' Exit Function leaves the Boolean result at its default, False.
        If UserPermissions_helper_confirmpermission(UserIdentityRecord.LocalUser, 100, True, False) = False Then
            Exit Function
        End If

        If SetUpTemporaryWorkingDirectory(False, True) = False Then Return False

        ActiveDirectory = GetActiveRelativePath()

        DesktopFullPath = Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory)

        If Not ActiveDirectory = String.Empty Then
            relativechildpath = New DirectoryInfo(ActiveDirectory).Name
        Else
            relativechildpath = ""
        End If
        ' relativebasepath is the active path minus its last folder name, so "Projects\Alpha"
        ' gives "Projects\". With no active directory, both parts are empty.
        relativebasepath = Microsoft.VisualBasic.Left(ActiveDirectory, ActiveDirectory.Length - relativechildpath.Length)

        LogFileAddEntry_main("Drop Directory started", 1, ActiveDirectory, Workspace_Current_Index)

        If Not DesktopFullPath = String.Empty Then

            'Now we can start
            Form_CaltaTor.SuperTabControl1.Enabled = False

            ' Now is converted to text in the current culture. Colons, slashes and dots are removed
            ' because a colon or slash is not allowed in a Windows folder name.
            NewTempWorkingDirectoryName = Now()
            NewTempWorkingDirectoryName = Replace(NewTempWorkingDirectoryName, ":", String.Empty)
            NewTempWorkingDirectoryName = Replace(NewTempWorkingDirectoryName, "/", String.Empty)
            NewTempWorkingDirectoryName = Replace(NewTempWorkingDirectoryName, ".", String.Empty)

            ' The target folder is the workspace name, a space and the cleaned timestamp. Its
            ' subfolders are created per file below.
            DesktopFullPath = System.IO.Path.Combine(DesktopFullPath, WS_Name(Workspace_Current_Index) & " " & NewTempWorkingDirectoryName)



            tempfilelist = ConsolidatedFileList(RuleNumber, True, ActiveDirectory, False, "*", True)
            TotalFileCount = tempfilelist.Count

            PreviousTempstring = String.Empty

            If tempfilelist.Count > 0 Then

                ' Reset here so an interrupt left over from an earlier operation does not stop
                ' this loop at once.
                GlobalVariables.GlobalInterrupt = False

                For Each DTD_rawfile In tempfilelist


                    If Not DTD_rawfile = String.Empty Then

                        VersionHistoryList.Clear()
                        LongFilename = DTD_rawfile

                        ' Each child element of the metadata document is one stored version, and
                        ' its attributes are read into VersionHistory records. A missing attribute
                        ' or a non-numeric Version throws, and nothing in this method catches it.
                        If Metadata_Read(LongFilename, False, metadatafile, xmlDoc) = True Then

                            If Not xmlDoc.DocumentElement Is Nothing Then


                                'New way
                                For j = 0 To xmlDoc.DocumentElement.ChildNodes.Count - 1
                                    localfilename = xmlDoc.DocumentElement.ChildNodes(j).Attributes.ItemOf("FilenameOfDocument").Value
                                    Version = xmlDoc.DocumentElement.ChildNodes(j).Attributes.ItemOf("Version").Value

                                    datestring = xmlDoc.DocumentElement.ChildNodes(j).Attributes.ItemOf("Date_checkin").Value
                                    Owner = xmlDoc.DocumentElement.ChildNodes(j).Attributes.ItemOf("Owner").Value

                                    CurrentVersionHistory.FileName = localfilename
                                    CurrentVersionHistory.Version = Version
                                    CurrentVersionHistory.CheckInDate = datestring
                                    CurrentVersionHistory.Editor = Owner

                                    VersionHistoryList.Add(CurrentVersionHistory)
                                Next

                                VersionHistoryMaxCount = VersionHistoryGetMaxCount()
                                'The history list may be longer than the max number of versions in versiohistorymaxcount.
                                'hence sort and select the highest version number.
                                VersionHistoryList.Sort(AddressOf LastVersionFirst)

                                i = 1
                                ' Only the record that LastVersionFirst sorts to the front is
                                ' copied. Because i is 1 here, the test passes whenever the
                                ' maximum is negative or at least 1. An empty metadata document
                                ' makes First throw.
                                CurrentVersionHistory = VersionHistoryList.First
                                If VersionHistoryMaxCount < 0 Or i <= VersionHistoryMaxCount Then
                                    'copy a single specific version from the list
                                    checkoutPath = System.IO.Path.GetDirectoryName(LongFilename)

                                    'get a version of the file. Put it in the working directory, and give it version 0
                                    CheckoutFilename = System.IO.Path.Combine(checkoutPath, CurrentVersionHistory.FileName)
                                    ' An empty return means the checkout produced no temporary
                                    ' copy, and the document is skipped without a message.
                                    tempstring = CheckOutDocumentLowLevel(CheckoutFilename, True, False, CaltaTor_FileType.File_ContentData, False)

                                    If Not tempstring = String.Empty Then

                                        'File is copied to temp working directory, and given version number
                                        DesktopFilename = System.IO.Path.GetFileName(DTD_rawfile)
                                        DesktopSubdirectory = System.IO.Path.GetFileNameWithoutExtension(DesktopFilename)

                                        extension = System.IO.Path.GetExtension(DesktopFilename)



                                        Version = CurrentVersionHistory.Version


                                        ' Keeps the path from the active folder downward. With
                                        ' relativebasepath "Projects\" (9 characters), a
                                        ' checkoutPath of "Projects\Alpha\Sub" becomes
                                        ' "Alpha\Sub".
                                        checkoutPath = Microsoft.VisualBasic.Right(checkoutPath, checkoutPath.Length - relativebasepath.Length)

                                        ' For "plan.pdf" at version 4, the target becomes the
                                        ' desktop folder, then "Alpha\Sub", then "plan Version
                                        ' 4.pdf".
                                        DesktopPath = System.IO.Path.Combine(DesktopFullPath, checkoutPath, DesktopSubdirectory & " Version " & Version & extension)

                                        DesktopSubdirectory = System.IO.Path.GetDirectoryName(DesktopPath)

                                        If Not FAC.FileAccessController_DirectoryExists(DesktopSubdirectory, Workspace_Current_Index) Then
                                            FAC.FileAccessController_DirectoryCreate(DesktopSubdirectory, Workspace_Current_Index)
                                        End If

                                        ' A file already at the target is not overwritten, and the
                                        ' move is skipped.
                                        If FAC.FileAccessController_FileExists(DesktopPath, True, Workspace_Current_Index) = False Then
                                            FAC.FileAccessController_FileMove(tempstring, DesktopPath, Workspace_Current_Index)
                                        End If

                                        ' All three file times are set to the check-in date,
                                        ' converted from the attribute text using the current
                                        ' culture.
                                        CheckinDate = CurrentVersionHistory.CheckInDate
                                        FAC.FileAccessController_FileSetTimes(DesktopPath, CheckinDate, CheckinDate, CheckinDate, Workspace_Current_Index)

                                        'clean checkout flag file
                                        CheckOutFlagFile_Remove(tempstring, False)
                                    End If
                                End If

                                i += 1

                            End If

                        Else

                            ' Cancel ends the drop with False. Retry does not reread this file;
                            ' the loop simply continues with the next one.
                            If MessageBox.Show("Error reading file. Cancel Drop to Desktop?", "CaltaTor - Drop Folder to Desktop", MessageBoxButtons.RetryCancel, MessageBoxIcon.Error, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Cancel Then
                                DropOK = False
                                Exit For
                            End If

                        End If

                        'update code
                        InformationPanelUpdate("Drop Folder to Desktop " & tempfilelist.Count & " File(s) ", False, False, DTD_rawfile, "Processing", TotalFileCount, tempfilelist.Count, tempfilelist.Count, True, "", False, True, True)

                        ' TotalFileCount counts down the files still to process, for the progress
                        ' display.
                        TotalFileCount -= 1

                        ' DoEvents lets pending window events run between files, so
                        ' GlobalInterrupt can change while the loop is active.
                        Application.DoEvents()

                        If GlobalInterrupt = True Then
                            AuditTrailAddEvent("Drop Folder to Desktop Aborted", "", "")
                            DropOK = False
                            Exit For
                        Else

                        End If

                    End If

                Next
            End If

        Else ' end of  if ok continue

            DropToDesktop_Directory = False
            DropOK = False

        End If

        ' Runs on every path that reached the desktop check: the progress panel is cleared, the
        ' interrupt is reset and the tabs are re-enabled before the result and an audit event are
        ' written.
        InformationPanelUpdate("", True, False, "", "", 0, 0, 0, True, "", False, False, True)

        GlobalInterrupt = False
        Form_CaltaTor.SuperTabControl1.Enabled = True

        DropToDesktop_Directory = DropOK
        AuditTrailAddEvent("Backup finished", If(DropOK, "OK", "Failed"), "")
    End Function

#End Region


End Module
