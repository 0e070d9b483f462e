Imports System.runtime.InteropServices
Imports System.text
Imports System.Security.Cryptography
Imports System.Reflection
Imports System.xml
Imports System.io
Imports DevComponents.DotNetBar


Partial Module Code_Base

    '''<summary>
    '''write user settings 
    '''</summary>
    Public Function Settings_Security_Write() As Boolean
        ' Returns True once all three values are stored and False if any step throws; a failure is
        ' written to both the audit trail and the system log, a success only to the system log.
        Try

            'Security
            '''''''''
            CustomMySettings.Store("MultiFactorLogIn", Form_CaltaTor.MultiStageAuth_CheckBox.Checked.ToString)
            ' The auto-logout box must hold a number from 1 to 60 after rounding; anything else
            ' (empty, text, 0, 75) empties the box and stores "0". The range check rounds with
            ' CInt, but the stored value is the box text as typed, so "12.5" passes and is stored
            ' as "12.5".
            If (IsNumeric(Form_CaltaTor.Autologout_TextBox.Text)) Then
                If CInt(Val(Form_CaltaTor.Autologout_TextBox.Text)) <= 0 Or (CInt(Val(Form_CaltaTor.Autologout_TextBox.Text)) > 60) Then
                    Form_CaltaTor.Autologout_TextBox.Text = String.Empty
                    CustomMySettings.Store("AutoLogOut", "0")
                Else
                    CustomMySettings.Store("AutoLogOut", Form_CaltaTor.Autologout_TextBox.Text)
                End If

            Else
                Form_CaltaTor.Autologout_TextBox.Text = String.Empty
                CustomMySettings.Store("AutoLogOut", "0")
            End If

            ' The license key comes from LicenseIdentification rather than from the form, so it is
            ' stored again with the security options on every write.
            CustomMySettings.Store("LicenseKey", LicenseIdentification.LicenseKey)

            Settings_Security_Write = True
            SystemLog("Write Settings OK", False)
        Catch
            Settings_Security_Write = False
            AuditTrailAddEvent("Write Settings", "Failed", "")
            SystemLog("Write Settings failed", True)
        End Try
    End Function


    ''' <summary>
    ''' Settings are written only when the access status is full client or setup; for any other
    ''' status the call does nothing and reports nothing.
    ''' </summary>
    Public Sub SaveSetup()
        'save only if Setup-Rights allowed 
        If (GlobalVariables.CPW_AllowAccess_Status = GlobalVariables.CPW_AllowAccess_FullClient Or GlobalVariables.CPW_AllowAccess_Status = GlobalVariables.CPW_AllowAccess_Setup) Then
            Settings_Security_Write()
        End If

    End Sub


    ''' <summary>
    ''' get a folder by asking user 
    ''' </summary>
    Public Function GetFolderBox(ByVal defaultDir As String) As String
        ' The dialog is disposed at the end, after both the OK path and the cancel path.
        Dim BrowserDialog As New FolderBrowserDialog

        ' The start folder is preselected only when it is given and still exists on disk;
        ' otherwise the dialog opens at its own default.
        If defaultDir <> String.Empty Then
            If Directory.Exists(defaultDir) Then
                BrowserDialog.SelectedPath = defaultDir
            End If
        End If
        ' Cancelling or closing the dialog returns an empty string, which callers test instead of
        ' a dialog result.
        If BrowserDialog.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            GetFolderBox = BrowserDialog.SelectedPath
        Else
            GetFolderBox = String.Empty
        End If
        BrowserDialog.Dispose()

    End Function


    ''' <summary>
    ''' Builds len characters drawn from the alphabet below with System.Random. When upper is True,
    ''' the result is converted to capitals.
    ''' </summary>
    Public Function GenerateRandomString(ByRef len As Integer, ByRef upper As Boolean) As String
        Dim seed As Integer
        ' The seed source depends on whether len is odd or even. Odd lengths use the tick count.
        ' Even lengths use milliseconds since the start of 1970, because Date.MinValue is year 1
        ' and 1969 years are added. Both values are reduced modulo Integer.MaxValue so that CInt
        ' cannot overflow.
        If len Mod 2 = 1 Then
            seed = CInt(Date.Now.Ticks Mod Integer.MaxValue)
        Else
            seed = CInt(Date.Now.Subtract(Date.MinValue.AddYears(1969)).TotalMilliseconds Mod Integer.MaxValue)
        End If
        Dim random = New Random(seed)

        Dim chars() = "abcdefghijklmnopqrstuvwxyzABCDEFGHIJKLOMNOPQRSTUVWXYZ0123456789".ToCharArray()
        Dim sbuilder As String = String.Empty
        For i = 0 To len - 1
            ' Random.Next(n) returns 0 to n-1, so every index lands inside chars.
            sbuilder &= chars(random.Next(chars.Length))
        Next

        Return IIf(upper, sbuilder.ToUpper, sbuilder)
    End Function


    ''' <summary>
    ''' Shortens a path to at most len characters for the information panel. It keeps the file name
    ''' and cuts out the middle of the path, marking the cut with a seven-character ellipsis.
    ''' </summary>
    Public Function InformationPanelFilename(fnpath As String, len As Integer) As String
        Dim fn, fnLeft, fnRight, fnEllipsis As String
        fnEllipsis = "  ...  "
        'If the file name is longer than what is allowed, go down the path
        If fnpath.Length() > len Then
            fn = System.IO.Path.GetFileName(fnpath) 'Just the file name
            'If the file name itself is longer than what is allowed, chop the left side and add the ellipsis
            If fn.Length() > len Then
                ' Example with len 60 and a 70-character file name: the result is the ellipsis
                ' plus the last 53 characters of the path, 60 characters in total.
                Return fnEllipsis & Right(fnpath, len - fnEllipsis.Length)
                'Otherwise, we have to bring in part of the path as well
            Else
                'If the file name and the ellipsis already add up to the allowed length, just return that
                If fn.Length + fnEllipsis.Length >= len Then Return fn
                'Otherwise, start chopping up the path and fill in what you can

                'get rest after path   
                fnRight = Right(fnpath, fn.Length + 1)
                'Put together the left side of the string
                fnLeft = Left(fnpath, Int(len - fnRight.Length - fnEllipsis.Length))
                ' Example with len 60, an 80-character path and a 20-character name: fnRight is
                ' the backslash plus the name (21 characters) and fnLeft is the first 32
                ' characters, giving 32+7+21 = 60. With len 30 and a 10-character name, fnLeft
                ' would be only 12 characters, under the 15 minimum, so the leading part is
                ' dropped and "  ...  \name" is returned.
                If (fnLeft.Length < 15) Then
                    InformationPanelFilename = fnEllipsis & fnRight
                Else
                    InformationPanelFilename = fnLeft & fnEllipsis & fnRight
                End If

                Return InformationPanelFilename

            End If
            'Not even close to needing to tokenize
        Else
            ' A path that already fits is returned unchanged.
            Return fnpath
        End If
    End Function


    ''' <summary>
    ''' Drives the shared information panel form. Each call either closes the panel (PanelON False)
    ''' or shows it in one of two modes: a status list or a file progress view.
    ''' </summary>
    Public Sub InformationPanelUpdate(Title As String, showDrivePerformance As Boolean, showStatusTile As Boolean, FileName As String, FileStatus As String, FileNtoProcess As Integer, FileCountMax As Integer, MaxValue As Integer, UpdateValue As Boolean, StatusItem As String, StatusListClear As Boolean, PanelON As Boolean, ShowCancel As Boolean)
        ' Closing returns at once, so every other argument is ignored in that case.
        If PanelON = False Then
            Form_InformationPanel.Close()
            Exit Sub
        Else
            Form_InformationPanel.TopMost = True
            ' Show is non-modal, so the caller keeps running; repainting relies on the Refresh and
            ' DoEvents calls at the end.
            Form_InformationPanel.Show() ' non modal - own thread
        End If

        Form_InformationPanel.InfoPanel_Titel.Text = Title
        Form_InformationPanel.Refresh()

        If showDrivePerformance = True Then
            Form_InformationPanel.Panel_StoragePerformance.Visible = True
        Else
            Form_InformationPanel.Panel_StoragePerformance.Visible = False
        End If

        If ShowCancel = True Then
            Form_InformationPanel.Cancel_Button.Enabled = True
        Else
            Form_InformationPanel.Cancel_Button.Enabled = False
        End If

        ' In status mode the list view is placed over the file panel at the same position and
        ' size. Each call appends StatusItem as one row, after clearing the list first when
        ' StatusListClear is set.
        If showStatusTile = True Then
            'status labeled item needs to be one string, as we have only one variable keeping info
            If True Then
                Form_InformationPanel.Infopanel_ListView.Visible = True
                Form_InformationPanel.Infopanel_ListView.Refresh()

                Form_InformationPanel.FilePanel.Visible = False
                Form_InformationPanel.FilePanel.Refresh()

                If StatusListClear = True Then
                    Form_InformationPanel.Infopanel_ListView.Clear()
                End If

                Form_InformationPanel.Infopanel_ListView.Location = New Point(Form_InformationPanel.FilePanel.Location.X, Form_InformationPanel.FilePanel.Location.Y)
                Form_InformationPanel.Infopanel_ListView.Size = New System.Drawing.Size(Form_InformationPanel.FilePanel.Size)
                Form_InformationPanel.Infopanel_ListView.Items.Add(StatusItem)
                Form_InformationPanel.Infopanel_ListView.Refresh()
                Form_InformationPanel.Infopanel_ListView.Show()
            End If

        Else 'scrollable list
            'status labeled item needs to be one string, as we have only one variable keeping info
            If True Then
                Form_InformationPanel.Infopanel_ListView.Visible = False
                Form_InformationPanel.Infopanel_ListView.Refresh()

                Form_InformationPanel.FilePanel.Visible = True
                Form_InformationPanel.FilePanel.Refresh()

                ' Maximum is set before Value, so the new value is checked against the new range.
                Form_InformationPanel.InfoPanel_ProgressBar.Maximum = MaxValue
                Form_InformationPanel.InfoPanel_ProgressBar.Minimum = 0

                If UpdateValue Then
                    ' The bar shows files already done: with FileCountMax 100 and FileNtoProcess
                    ' 30 it is set to 70. The result must lie between 0 and MaxValue, or the
                    ' progress bar throws.
                    Form_InformationPanel.InfoPanel_ProgressBar.Value = FileCountMax - FileNtoProcess
                End If

                Form_InformationPanel.Info_Label1.Text = FileNtoProcess.ToString
                ' The file name is shortened to 60 characters by InformationPanelFilename.
                Form_InformationPanel.Info_Label2.Text = InformationPanelFilename(FileName, 60)

                Form_InformationPanel.info_Label3.Text = FileStatus
            End If
        End If

        Form_InformationPanel.Refresh()
        ' DoEvents processes pending window messages so the panel repaints before control returns
        ' to the caller.
        System.Windows.Forms.Application.DoEvents()

    End Sub


    ' drag and drop handle
    '''''''''''''''''''''''
    Public Function DragDropHandle(ByVal list() As String, ByVal DropEventUseTargetFromTree As Boolean) As Boolean
        ' Dropped paths are sorted into files and folders below, and each group is passed to its
        ' own add routine.
        Dim filePath As String
        Dim targetFiles As New List(Of String)
        Dim targetFolders As New List(Of String)

        ' A workspace index of 0 refuses the drop with a message and an audit entry.
        If (Workspace.Workspace_Current_Index = 0) Then
            MsgBox("First mount a workspace, then drag and drop.")
            AuditTrailAddEvent("Drag Drop to unmounted workspace", "failed", "")
            Return False
        End If

        ' Both permission checks must pass; if either fails, the call returns False before any
        ' panel is shown.
        If Not Code_UserHandling.UserPermissions_helper_confirmpermission(UserIdentityRecord.LocalUser, 310, True, False) Then Return False
        If Not Code_UserHandling.UserPermissions_helper_confirmpermission(UserIdentityRecord.LocalUser, 140, True, False) Then Return False

        Form_InformationPanelSmall.InfoMiniPanel("Add", "...", True, False, False, True, True)

        ' Each path is tested against the current workspace through FAC. A path that is neither an
        ' existing file nor an existing directory is skipped without notice.
        For Each filePath In list
            Dim fileName As String = System.IO.Path.GetFileName(filePath)
            Dim DirectoryNameToCheck As String = System.IO.Path.GetDirectoryName(filePath)

            If FAC.FileAccessController_FileExists(filePath, True, Workspace.Workspace_Current_Index) Then
                targetFiles.Add(filePath)
            Else
                If FAC.FileAccessController_DirectoryExists(filePath, Workspace.Workspace_Current_Index) Then
                    targetFolders.Add(filePath)
                End If
            End If
        Next

        ' Files are added before folders. The result of the file add does not change the return
        ' value.
        If targetFiles.Count >= 1 Then
            AddFilesToCaltaTor_Entry(False, targetFiles.ToArray, DropEventUseTargetFromTree)
        End If

        If targetFolders.Count >= 1 Then

            ' When adding the folders fails, the mini panel gets the same two closing calls as on
            ' success, and then False is returned.
            If Not Code_FileOperations.AddFolder_Entry(False, targetFolders, DropEventUseTargetFromTree) Then
                Form_InformationPanelSmall.InfoMiniPanel("Add", "OK", False, False, True, True, True)
                Form_InformationPanelSmall.InfoMiniPanel("", "", True, True, False, True, True)
                Return False
            End If
        End If

        Form_InformationPanelSmall.InfoMiniPanel("Add", "OK", False, False, True, True, True)
        Form_InformationPanelSmall.InfoMiniPanel("", "", True, True, False, True, True)
        Return True

    End Function

    ''' <summary>
    ''' Sends the logout call, then waits two seconds so that call can proceed on its own thread. It
    ''' then closes the main form and ends the process. End stops everything at once, so nothing
    ''' after this call runs.
    ''' </summary>
    Public Sub CaltaTor_End()

        LicenseHandling.Thread_CallingHome("logout")
        Threading.Thread.Sleep(2000)

        Form_CaltaTor.Dispose()
        Form_CaltaTor.Close()
        Application.Exit()
        End

    End Sub

    ''' <summary>
    ''' Returns True when the relative path appears in the check-out list. The ByRef flag is reset
    ''' to False on every call and set to True only when that row's Tag equals this computer's
    ''' identifier.
    ''' </summary>
    Public Function IsDocumentCheckedOut(ByVal RelativePathFile As String, ByRef IhaveCheckedOutTheDocument As Boolean) As Boolean
        Dim LVItem As ListViewItem = Nothing

        IhaveCheckedOutTheDocument = False

        ' A blank or whitespace-only path counts as not checked out.
        If Trim(RelativePathFile) = String.Empty Then Return False

        ' FindItemWithText needs a valid start index, so an empty list is skipped rather than
        ' searched at index 0.
        If Form_CaltaTor.ListView_CheckOutDocuments.Items.Count > 0 Then  'threading related issue
            ' The search includes sub-items and is not a prefix search, so the path must match a
            ' cell's text completely.
            LVItem = Form_CaltaTor.ListView_CheckOutDocuments.FindItemWithText(RelativePathFile, True, 0, False)
        End If

        If LVItem Is Nothing = False Then
            If LVItem.Tag = UserLocalData.ThisComputerMACCPU Then
                IhaveCheckedOutTheDocument = True
            End If
            Return True
        End If

        Return False

    End Function


    ''' <summary>
    ''' Adds one row (time, user name, message, error flag) to the system audit list view of the
    ''' main form.
    ''' </summary>
    Public Sub SystemLog(ByVal Message As String, Optional ByVal IsError As Boolean = False)
        Dim LVItem As ListViewItem
        ' AllowLogFileWrite works as a busy flag. It is cleared while a row is being added and set
        ' again afterwards, so a message that arrives during another add, or while the flag is
        ' off, is dropped.
        If GlobalVariables.AllowLogFileWrite = False Then Exit Sub

        GlobalVariables.AllowLogFileWrite = False

        Dim arr(3) As String
        arr(0) = Now()
        arr(1) = UserLocalData.Username
        arr(2) = Message
        arr(3) = IsError

        LVItem = New ListViewItem(arr)

        ' Any exception while adding is swallowed so logging never fails the caller; the flag is
        ' still restored below.
        Try
            ' Default forms are per thread: from another thread (calling home) the entry goes to the
            ' shown main form, on that form's thread, and that thread makes no hidden main form.
            If TypeOf Threading.SynchronizationContext.Current Is WindowsFormsSynchronizationContext Then
                Form_CaltaTor.ListView_SystemAuditTrail.Items.Add(LVItem)
            Else
                ' When no main form is open, the row is discarded.
                Dim Shown As Form_CaltaTor = Application.OpenForms.OfType(Of Form_CaltaTor)().FirstOrDefault()
                If Shown IsNot Nothing Then Shown.BeginInvoke(New Action(Sub() Shown.ListView_SystemAuditTrail.Items.Add(LVItem)))
            End If
        Catch ex As Exception
        End Try
        GlobalVariables.AllowLogFileWrite = True

    End Sub

    ''' <summary>
    ''' Find executable application
    ''' </summary>
    Public Function getApplicationForExtension(ByVal ext As String) As String
        ' Looks up the program for an extension in HKEY_CLASSES_ROOT. It reads the extension key's
        ' default value to get the file type name, then reads that type's Shell\Open\Command
        ' default value. Returns "" when any key is missing or anything throws.
        Dim regKey As Microsoft.Win32.RegistryKey
        Dim app As String

        regKey = Microsoft.Win32.Registry.ClassesRoot
        app = ""

        ' "pdf" and ".pdf" are treated the same.
        If Not ext.StartsWith(".") Then ext = "." & ext

        Try
            regKey = regKey.OpenSubKey(ext)

            If Not regKey Is Nothing Then

                Dim extFile As String = regKey.GetValue("").ToString
                regKey.Close()

                If extFile <> "" Then

                    regKey = Microsoft.Win32.Registry.ClassesRoot.OpenSubKey(extFile & "\Shell\Open\Command")

                    app = regKey.GetValue("").ToString

                    ' Takes the first double-quoted segment of the command. Groups(0) is the whole
                    ' match including the quotes, which are removed below. Example: the command
                    ' "C:\Tools\app.exe" "%1" gives C:\Tools\app.exe. An unquoted command has no
                    ' match and yields "".
                    app = System.Text.RegularExpressions.Regex.Match(app, "\""(.*?)\""").Groups(0).Value

                End If

            End If

            app = Replace(app, Chr(34), "")

        Catch ex As Exception

            app = ""

        Finally
            ' The root key is shared and left open; only subkeys opened here are closed.
            If regKey IsNot Nothing AndAlso regKey IsNot Microsoft.Win32.Registry.ClassesRoot Then regKey.Close()
        End Try

        Return app

    End Function

    ''' <summary> 
    ''' Get associated program for the file extension/type given.
    ''' </summary> 
    ''' <param name="FileExtension">Type of file.</param>
    Public Function GetAssociatedProgram(ByVal FileExtension As String) As String
        ' Same registry lookup as getApplicationForExtension, but the program path is cut out of
        ' the command by splitting on quotes and on "/", so unquoted commands are handled too.
        Dim startInfo As Microsoft.Win32.RegistryKey
        Dim openCommand As Microsoft.Win32.RegistryKey

        Dim user_mimetype As String
        Dim openProgramPath As String

        startInfo = Microsoft.Win32.Registry.ClassesRoot
        openCommand = Microsoft.Win32.Registry.ClassesRoot

        Try
            ' An empty FileExtension makes Substring throw, which goes to the Catch and returns
            ' "".
            If FileExtension.Substring(0, 1) <> "." Then
                FileExtension = "." & FileExtension
            End If
            startInfo = startInfo.OpenSubKey(FileExtension.Trim)
            ' If the extension key is missing, startInfo is Nothing and this line throws into the
            ' Catch.
            user_mimetype = startInfo.GetValue("")
            openCommand = openCommand.OpenSubKey(user_mimetype & "\shell\open\command")
            Dim sCommands As String() = Split(openCommand.GetValue(Nothing), """")

            ' A quoted command starts with a quote, so the first split piece is empty and the path
            ' is the second piece: "C:\A\b.exe" "%1" yields C:\A\b.exe. An unquoted command such
            ' as C:\A\b.exe /open %1 keeps the first piece, drops %1, is cut at "/" and trimmed to
            ' C:\A\b.exe.
            If sCommands(0).Trim.Length > 0 Then
                openProgramPath = sCommands(0).Replace("%1", "")
                sCommands = Split(openProgramPath, "/")
                openProgramPath = Trim(sCommands(0))
                GetAssociatedProgram = openProgramPath
            Else
                openProgramPath = sCommands(1).Replace("%1", "")
                sCommands = Split(openProgramPath, "/")
                openProgramPath = Trim(sCommands(0))
                GetAssociatedProgram = openProgramPath
            End If
        Catch
            GetAssociatedProgram = ""
        Finally
            If startInfo IsNot Nothing AndAlso startInfo IsNot Microsoft.Win32.Registry.ClassesRoot Then startInfo.Close()
            If openCommand IsNot Nothing AndAlso openCommand IsNot Microsoft.Win32.Registry.ClassesRoot Then openCommand.Close()
        End Try
    End Function


    ''' <summary>
    ''' Copies the file list selection into the ActiveDirectoryFile field and refreshes the document
    ''' details when exactly one item is selected.
    ''' </summary>
    Public Sub LstFilesSelectionChanged()
        Dim FileSelected As Boolean = False
        Dim ittst As New ListViewItem

        Select Case Form_CaltaTor.LstFiles.SelectedItems.Count
            Case 0
                Form_CaltaTor.ActiveDirectoryFile.Text = String.Empty
            ' With one item selected, the field shows that item's Tag.
            Case 1
                For Each ittst In Form_CaltaTor.LstFiles.SelectedItems
                    Form_CaltaTor.ActiveDirectoryFile.Text = ittst.Tag
                Next
            ' With several items selected, the field ends up holding the folder of the first
            ' selected item's Tag; ittst still refers to that item after the Exit For.
            Case Else
                For Each ittst In Form_CaltaTor.LstFiles.SelectedItems
                    Form_CaltaTor.ActiveDirectoryFile.Text = ittst.Tag
                    Exit For
                Next

                Dim activeDirectoryF As String = System.IO.Path.GetDirectoryName(ittst.Tag)
                Form_CaltaTor.ActiveDirectoryFile.Text = activeDirectoryF
        End Select

        ' Details are shown only for exactly one selected item. FileSelected is True only for
        ' filesystem types 20 and 40.
        If Form_CaltaTor.LstFiles.SelectedItems.Count = 1 Then
            If (Workspace.Workspace_ActiveFilesystemType = 20) Or (Workspace.Workspace_ActiveFilesystemType = 40) Then
                FileSelected = True
            End If

            DocumentDetailsShow(False, FileSelected, True)
        End If
    End Sub


    ' verbesserung zu CombineStrings
    ' berücksichtigt ein nicht vorhandenes path2
    ' schneidet eventuell einen backslash weg
    ''''''''''''''''''''''''''''''''''''''''''''
    Public Function SmartPathCombine(ByVal path1 As String, ByVal path2 As String) As String
        ' Path.Combine returns path2 alone when it starts with a backslash, so one leading
        ' backslash is removed first. Example: "C:\data" with "\sub\a.txt" gives
        ' C:\data\sub\a.txt. An empty path2 returns path1.
        If (path2 <> String.Empty) Then
            If (path2(0) = "\") Then
                path2 = path2.Remove(0, 1)
            End If
        End If
        Return Path.Combine(path1, path2)
    End Function

    ''' <summary>
    ''' Clear all temporary workspace variables
    '''</summary>
    Public Sub Clear_TemporaryWorkspaceVariables()

        ' Resets both password fields and the other setup values to empty or Nothing.
        Global_TemporaryWorkspaceVariables.ButtonPressed = Nothing
        Global_TemporaryWorkspaceVariables.CaltaTorStorageLicense = String.Empty
        Global_TemporaryWorkspaceVariables.ListOfKeyFiles = Nothing
        Global_TemporaryWorkspaceVariables.Password1 = String.Empty
        Global_TemporaryWorkspaceVariables.Password2 = String.Empty
        Global_TemporaryWorkspaceVariables.StorageFolderSimpleSetup = String.Empty

    End Sub

End Module


#Region "CryptoDH"

''' <summary>
''' Diffie-Hellman key agreement over a small modulus. Each side keeps a private exponent in
''' settings and publishes g^private mod n. Step1 (user), Step2 (admin) and Step3 (user) must run in
''' that order. The secret they share becomes the AES key that carries the disk password from admin
''' to user.
''' </summary>
Module Code_CryptoDiffiHellmannKeyExchange

    ''' <summary>
    ''' Both sides must use the same n and g. n is below 2^30, so any two values below n multiply to
    ''' less than 2^60, and the products in Modular_Pow fit in a Long.
    ''' </summary>
    Private Const public_largeprimenumber_n As Long = 1073676287     'just a large number
    Private Const public_primitiveprimenumber_g As Long = 16769023   'just a large number

    '''<summary>
    '''User generates public and private key parameters; user saves his private key in strng
    '''</summary>
    Public Function ExchangePrivateFileKey_User_Step1() As Long
        Dim PublicTotientResult As Long
        Dim PrivateKey As Long

        ' On first use the setting is empty, so PrivateKey stays 0 and Init creates a key through
        ' its ByRef parameter. The key is then stored, so later calls reuse it and return the same
        ' public value.
        If CustomMySettings.Retrieve("SecretUserKey") = String.Empty Then
        Else
            Dim keystr As String = CustomMySettings.Retrieve("SecretUserKey")  ' key for ever and always
            PrivateKey = CLng(keystr)
        End If

        PublicTotientResult = Init(PrivateKey)         'in any case compute public key .. 

        CustomMySettings.Store("SecretUserKey", PrivateKey)

        Return PublicTotientResult
    End Function

    '''<summary>
    '''Admin generates public and private key parameters; encrypts shared diskpassword using secret obtained from users public password parameter
    '''</summary>
    Public Function ExchangePrivateFileKey_Admin_Step2(ByVal UserPublicKey As Long, ByVal DiskPassWord_DPW As String,
                                                       ByRef EncryptedContainerWithFileKey As String) As Long
        Dim PublicTotientResult As Long
        Dim PrivateKey As Long

        'reproduce shared secret from users personal secret and the recieved public key 
        If CustomMySettings.Retrieve("SecretAdminKey") = String.Empty Then
        Else
            Dim keystr As String = CustomMySettings.Retrieve("SecretAdminKey")  ' key for ever and always
            PrivateKey = CLng(keystr)
        End If

        ' The admin key follows the same create-once rule as the user key in Step1.
        PublicTotientResult = Init(PrivateKey)
        CustomMySettings.Store("SecretAdminKey", PrivateKey)

        '''''
        Dim secret_shared As Long = UserPublicKey  '''public parameter sent to admin

        ' The admin raises the user's public value to the admin private key, (g^u)^a mod n, which
        ' equals the value the user computes in Step3.
        Dim secret_exp As Long = Modular_Pow(secret_shared, PrivateKey, public_largeprimenumber_n)              '''computing the shared key with known exponent
        ' The shared number is turned into a text key with Filename_GenerateHash before EncryptAES
        ' uses it; Step3 must apply the same two steps to decrypt.
        Dim cryptoKey As String = Filename_GenerateHash(secret_exp.ToString)
        EncryptedContainerWithFileKey = EncryptAES(DiskPassWord_DPW, cryptoKey)

        Return PublicTotientResult
    End Function

    '''<summary>
    '''User retreives shared secret. Using a similar deffie hellmann mechanis he compares the file keys from token and from fs
    '''</summary>
    Public Function ExchangePrivateFileKey_User_Step3(ByVal Admin_Public_Key As Long, ByVal EncryptedContainerWithFileKey As String) As String

        Dim SharedKey As Long = Admin_Public_Key
        Dim PrivateKey As Long
        Dim DecryptedContainerWithFileKey As String

        ' Step1 must already have stored SecretUserKey, because CLng of an empty setting throws.
        Dim keystr As String = CustomMySettings.Retrieve("SecretUserKey")  ' key for ever and always
        PrivateKey = CLng(keystr)
        ' (g^a)^u mod n equals the admin's (g^u)^a mod n, so the same cryptoKey results and the
        ' container decrypts.
        Dim secret_exp As Long = Modular_Pow(SharedKey, PrivateKey, public_largeprimenumber_n)
        ''''''''''''''''
        Dim cryptoKey As String = Filename_GenerateHash(secret_exp.ToString)
        DecryptedContainerWithFileKey = DecryptAES(EncryptedContainerWithFileKey, cryptoKey)

        Return DecryptedContainerWithFileKey

    End Function


    ''' <summary> ....
    ''' 1. Step: One side calls this function
    ''' </summary>
    ''' <param name="a">private key</param>
    ''' <remarks></remarks>
    Public Function Init(ByRef a As Long) As Long  'secrets are different

        ' Returns -1 when n fails the trial-division test. The check runs on every call and takes
        ' about 32,766 divisions for this n.
        If Is_Prime_Number(public_largeprimenumber_n) = False Then  'prime number can be reduced to the random number range checking
            Return -1
        End If

        ' A key of 0 or less means none exists yet. A positive key is kept, and only its public
        ' value is computed.
        If a <= 0 Then
            Dim randomBytes(3) As Byte
            Using rng As New RNGCryptoServiceProvider()
                rng.GetBytes(randomBytes)
            End Using
            ' Four random bytes give a UInt32. Taking it modulo n-3 gives 0 to n-4, and adding 1
            ' gives a key from 1 to n-3.
            a = 1 + CLng(BitConverter.ToUInt32(randomBytes, 0) Mod CUInt(public_largeprimenumber_n - 3))    'private key
        End If

        Return Modular_Pow(public_primitiveprimenumber_g, a, public_largeprimenumber_n)  'compute public key 

    End Function


    ''' <summary>
    ''' simple prime tester by trial division
    ''' </summary>
    Private Function Is_Prime_Number(ByVal n As Long) As Boolean
        ' Divides by every integer from 2 to floor(sqrt(n)). Inputs below 4 skip the loop and
        ' return True.
        Dim prime As Boolean = True
        For i = 2 To CInt(Int(Math.Sqrt(n)))
            If (n Mod i = 0) Then
                prime = False
                Return prime
            End If
        Next
        Return prime
    End Function


    ''' <summary>
    ''' modular exponentiation, returns a ^ b mod m
    '''</summary>
    Public Function Modular_Pow(ByVal a As Long, ByVal b As Long, ByVal m As Long) As Long
        ' Square-and-multiply: each set bit of b multiplies c by the current power of a, and a is
        ' squared once per bit. Example 3^5 mod 7: b is 101 in binary, so c becomes 3, then 3·4 =
        ' 12 mod 7 = 5, matching 243 mod 7 = 5. A b of 0 or less returns 1.
        Dim c As Long = 1
        Do While (b > 0)
            If ((b And 1) = 1) Then
                c = (c * a) Mod m
            End If
            b = (b >> 1)
            a = (a * a) Mod m
        Loop

        Return c
    End Function


End Module

#End Region
