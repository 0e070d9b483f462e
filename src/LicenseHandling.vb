Imports System.Threading

''' <summary>
''' Runs the application's licensing: it decides which edition (free, basic, professional or
''' enterprise) is active, checks in with a license server in the background, and unlocks or hides
''' user-interface features to match. License_Active is the entry point; it reads or asks for a key
''' and calls LicenseVerify, then GUISettingForLicenseAndWorkspaceType, which calls LicenseVerify
''' again. LicenseVerify does not talk to the server directly. It reads settings such as
''' LicenseDaystogo, ServerLastCommunication and ServerLastCall, which CallingHomeThread.CallingHome
''' writes from a separate thread. Storage licenses follow their own path: the key is decoded
''' locally, then a server answer fills the shared storage server slots in GlobalVariables.
''' </summary>
Module LicenseHandling

    ''' <summary>
    ''' Runs at activation or when the user asks to re-enter a key (ForceManualInput). With a stored
    ''' key and no forced input, it verifies silently. Otherwise it loops on the license dialog
    ''' until LicenseVerify reports good or trial, or the user accepts the free edition. Either way
    ''' it ends by setting LicenseIdentification.WhoAmI and refreshing the GUI.
    ''' </summary>
    Sub License_Active(ForceManualInput As Boolean)

        Dim GarbageNumeric As Boolean
        ' Set only when the user accepts the free-edition offer after a bad key; it ends the
        ' dialog loop even though the status is not good or trial.
        Dim skip As Boolean = False

        Dim LicenseKeyInput As String = String.Empty
        Dim PasswordAgreement As String
        Dim License As String
        Dim LicenseInstalledString As String

        Dim licenseCreated As DateTime

        'check for first installation
        PasswordAgreement = CustomMySettings.Retrieve("AvoidLossOfPasswordAgreement")
        ' An empty agreement setting means this is the first run. The user must confirm the
        ' zero-knowledge notice once, and the stored "TRUE" stops the prompt from appearing again.
        If PasswordAgreement = String.Empty Then
            ' Choosing No ends the whole process through End, so nothing below runs on a refused
            ' first start.
            If MessageBox.Show("CaltaTor® implements a 'zero-knowledge-policy'. There is no password recovery and CaltaTor® has zero access to your data. " & _
           " Store your passwords in a safe place." & vbCrLf & vbCrLf & _
           "Continue?", "CaltaTor®'s 'zero-knowledge-policy' ", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then
                End
            End If
            CustomMySettings.Store("AvoidLossOfPasswordAgreement", "TRUE")
        End If

        ' The stored key decides the branch below: a non-empty key with no forced input skips the
        ' dialog entirely.
        License = CustomMySettings.Retrieve("LicenseKey")

        Dim LicenseStatus As LicenseStatusEnum
        Dim LicenseVersion As CaltaTor_Version
        ' The automatic branch only verifies. It does not write settings or set
        ' LicenseIdentification.LicenseKey; those updates happen only in the dialog branch.
        If (License.Length > 0) And (Not ForceManualInput) Then
            'automatic license check without input
            LicenseVerify(True, License, LicenseVersion, LicenseStatus, LicenseKeyInput, licenseCreated, GarbageNumeric)
        Else
            'with user input
            Do
                ' The form is modal, so the radio button and text box are read only after the user
                ' closes it.
                Form_License.ShowDialog()
                If Form_License.FreeVersionRadioButton.Checked = True Then
                    License = String.Empty
                Else
                    License = Form_License.LicenseTextBox.Text
                End If
                ' An empty key is read as Cancel. If a key is already stored, the routine returns
                ' at once and leaves WhoAmI and the GUI as they were.
                If Trim(License) = String.Empty Then
                    'Cancel was clicked
                    If CustomMySettings.Retrieve("Licensekey").length > 0 Then
                        Exit Sub
                    Else
                        'Cancel for the first installation and no license key
                        License = LicenseGenerate(CaltaTor_Version.Free_for_personal_use, True, False)
                    End If
                End If
                ' LicenseVerify fills LicenseVersion, LicenseStatus, LicenseKeyInput (its message)
                ' and licenseCreated through ByRef.
                LicenseVerify(True, License, LicenseVersion, LicenseStatus, LicenseKeyInput, licenseCreated, GarbageNumeric)
                ' Any status other than good or trial gives the user a choice. OK clears the key
                ' and sets skip to leave the loop. Cancel leaves skip False, so the dialog is
                ' shown again.
                If Not (LicenseStatus = LicenseStatusEnum.good) And Not (LicenseStatus = LicenseStatusEnum.trial) Then
                    If MessageBox.Show("Invalid License Key. Continue with the FREE Version?", GlobalVariables.CaltaTorFormHeaderEnterLicense, MessageBoxButtons.OKCancel, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1) = DialogResult.OK Then
                        License = String.Empty
                        skip = True
                    End If
                End If

                'update license and version
                If (LicenseStatus = LicenseStatusEnum.good) And Not (LicenseStatus = LicenseStatusEnum.trial) Then
                    ' A key that differs from the stored one counts as newly entered, so its
                    ' install time restarts now. LicenseVerify uses that time as the license
                    ' creation date.
                    If License <> CStr(CustomMySettings.Retrieve("LicenseKey")) Then
                        'new license has been entered
                        CustomMySettings.Store("LicenseInstalled", Now())
                    End If
                    ' Verifies again so that the status, version and creation date reflect the
                    ' LicenseInstalled value just written.
                    LicenseVerify(True, License, LicenseVersion, LicenseStatus, LicenseKeyInput, licenseCreated, GarbageNumeric)
                End If
            Loop While Not ((LicenseStatus = LicenseStatusEnum.good) Or (LicenseStatus = LicenseStatusEnum.trial) Or (skip = True))

            'update license and version
            LicenseIdentification.LicenseKey = License

            'check for first installation
            LicenseInstalledString = CustomMySettings.Retrieve("LicenseInstalled")
            ' A missing or unparsable install time is treated as a first start and replaced with
            ' now. A valid existing value is kept, so re-entering the same key does not reset its
            ' age.
            If Not IsDate(LicenseInstalledString) Then
                'first start
                CustomMySettings.Store("LicenseInstalled", Now())
            End If
            Settings_Security_Write()

        End If

        'LicenseVersion is only set when valid
        LicenseIdentification.WhoAmI = LicenseVersion

        'now update the free version in case of the license is not good
        If Not LicenseStatus = LicenseStatusEnum.good Then
            ' Any status other than good forces the free edition, whatever version the key decoded
            ' to; trial status also ends up free here.
            LicenseIdentification.WhoAmI = CaltaTor_Version.Free_for_personal_use
        End If

        ' GUISettingForLicenseAndWorkspaceType reads LicenseIdentification.WhoAmI, so WhoAmI must
        ' be set before this call. The arguments skip the per-workspace user-count check.
        GUISettingForLicenseAndWorkspaceType(False, -1)

    End Sub
    ''' <summary>
    ''' Decrypts a license key and splits the plain text on "@" into creation date, expiration date,
    ''' a random part and the version number. This is the same order LicenseGenerate concatenates
    ''' them in. It returns True on success and False when decryption, splitting or date conversion
    ''' throws, and on failure it resets every ByRef output. The function has no declared return
    ''' type, so it returns the Boolean as an Object.
    ''' </summary>
    Function License_Decode(ByVal License As String, Optional ByRef LicenseKlartext As String = "", _
                            Optional ByRef licenseCreated As DateTime = Nothing, Optional ByRef licenseExpiration As DateTime = Nothing, _
                            Optional ByRef LicenseVersionInt As String = "") 'As Boolean

        Dim Security As New Security
        Try
            ' Security.decryptString turns the key back into text such as
            ' "created@expiration@random@versionInt".
            LicenseKlartext = Security.decryptString(License)

            ' The random part at index 2 is skipped. A key with fewer than four parts throws
            ' IndexOutOfRange here or below, and the method returns False.
            Dim SplitArray As String() = LicenseKlartext.Split("@")
            licenseCreated = CDate(SplitArray(0))
            licenseExpiration = CDate(SplitArray(1))
            ' The version is returned as text. When the caller passes an Integer ByRef, as
            ' LicenseVerify does, the text is converted back on return, so "20" arrives as 20.
            LicenseVersionInt = CStr(SplitArray(3))
            Return True

        Catch ex As Exception
            ' On failure every output is set to Nothing. An Integer receiving Nothing becomes 0,
            ' which LicenseVerify maps to the free edition through Case Else.
            LicenseKlartext = Nothing
            licenseCreated = Nothing
            licenseExpiration = Nothing
            LicenseVersionInt = Nothing
            Return False
        End Try


    End Function

    ''' <summary>
    ''' Decides the edition, status and user message for a key by combining three things: the
    ''' locally decoded key, the install time stored in settings, and the server results that
    ''' CallingHome left in settings. It then writes the status texts onto Form_CaltaTor and reports
    ''' through MaxWorkspacesReached whether the workspace count has reached the edition's limit.
    ''' With callhome True it first starts a background server check. That check is not awaited, so
    ''' the settings read below come from earlier check-ins.
    ''' </summary>
    Sub LicenseVerify(callhome As Boolean, ByVal License As String, _
                      ByRef LicenseVersion As CaltaTor_Version, ByRef LicenseStatus As LicenseStatusEnum, _
                      ByRef LicenseMessage As String, _
                      ByRef LicenseCreationDate As DateTime, ByRef MaxWorkspacesReached As Boolean)

        Dim LicenseAgeInMonths As Integer
        Dim LicenseKlartext As String = Nothing
        Dim LicenseCreatedDate As DateTime = Nothing
        Dim LicenseExpireDate As DateTime = Nothing
        Dim LicenseInstalledDate As DateTime = Nothing
        Dim LicenseVersionInt As Integer

        Dim MaxWorkspacesPossible As Integer

        Dim LicenseAlert As Integer
        Dim LicenseDaysToGo As Long
        Dim LicenseAsText As String
        Dim LicenseAlertText As String
        Dim LicenseCurrentVersion As String
        Dim LicenseCheck_skipped As Boolean = True

        Dim LicenseLastCall_AsText As String
        Dim LicenseLastCommunication_AsText As String
        Dim LicenseLastCall As DateTime
        Dim LicenseLastCommunication As DateTime

        Dim ServerCommunicationProblem As Boolean
        Dim ServerColommunicationProblemThresholdInDays As Long
        Dim LastCallinDays As Long


        ' Starts at 100 so that, when no last-communication time has ever been stored, the
        ' difference computed below is large and counts as a server problem.
        ServerColommunicationProblemThresholdInDays = 100 ''Flag
        ServerCommunicationProblem = False


        LicenseAlertText = String.Empty ''for on screen messages like: exprired etc
        ' Overwritten from the LicenseDaystogo setting further down; the -1 start only matters if
        ' that read throws.
        LicenseDaysToGo = -1 ''FLAG important
        LicenseMessage = String.Empty

        'calling home in any case
        If callhome Then
            ' Starts a thread and returns at once. Its writes to LicenseDaystogo and
            ' ServerLastCommunication may land before or after the reads below.
            Thread_CallingHome("license verify")
        End If

        Try
            ' The Boolean result is ignored. An undecodable key leaves LicenseVersionInt at 0,
            ' which Case Else maps to the free edition with one workspace.
            License_Decode(License, LicenseKlartext, LicenseCreatedDate, LicenseExpireDate, LicenseVersionInt)
            ' Maps the version number to the edition, the text shown on screen and the workspace
            ' limit: 40 is free (1), 30 basic (2), 20 professional (10), 10 enterprise (100). Any
            ' other number gives free with 1.
            Select Case LicenseVersionInt
                Case 40
                    LicenseVersion = CaltaTor_Version.Free_for_personal_use
                    LicenseAsText = "Free"
                    MaxWorkspacesPossible = 1
                Case 30
                    LicenseVersion = CaltaTor_Version.Basic
                    LicenseAsText = "Basic"
                    MaxWorkspacesPossible = 2
                Case 20
                    LicenseVersion = CaltaTor_Version.Professional
                    LicenseAsText = "Professional"
                    MaxWorkspacesPossible = 10
                Case 10
                    LicenseVersion = CaltaTor_Version.Enterprise
                    LicenseAsText = "Corporate"
                    MaxWorkspacesPossible = 100
                Case Else
                    LicenseVersion = CaltaTor_Version.Free_for_personal_use
                    LicenseAsText = "Free"
                    MaxWorkspacesPossible = 1
            End Select

            'try to use a license creation date which is not manipulatable
            LicenseInstalledDate = CustomMySettings.Retrieve("LicenseInstalled")
            ' Reached only when the install setting could be assigned as a date; from here the
            ' date checks below run.
            LicenseCheck_skipped = False ''make it standard
        Catch
            ' Any exception in the decode block, for example a LicenseInstalled value that does
            ' not convert to a date, lands here. It gives the free edition with good status and
            ' skips every date and grace-period check.
            LicenseMessage = "License Decoding failed"
            LicenseVersion = CaltaTor_Version.Free_for_personal_use
            LicenseAsText = "Free"
            MaxWorkspacesPossible = 1
            LicenseStatus = LicenseStatusEnum.good
            ' A fixed fallback install date. LicenseCreationDate reports this value on the failure
            ' path.
            LicenseInstalledDate = "01.01.1899"
            LicenseCheck_skipped = True
        End Try
        ' The caller receives the install date from settings, not the date inside the key, so the
        ' reported creation time follows local installation.
        LicenseCreationDate = LicenseInstalledDate

        '
        ' CHECKING LICENSE DATES
        '
        'CHECK LAST TIME OF CALLHOME
        LicenseLastCommunication_AsText = CustomMySettings.Retrieve("ServerLastCommunication")
        LicenseLastCall_AsText = CustomMySettings.Retrieve("ServerLastCall")
        ' Days since the server last answered. When no time is stored, the variable keeps its
        ' starting value of 100.
        If IsDate(LicenseLastCommunication_AsText) Then
            LicenseLastCommunication = DateTime.Parse(LicenseLastCommunication_AsText)
            ' DateDiff in days from the stored time to now; a time 12 days back gives 12.
            ServerColommunicationProblemThresholdInDays = DateDiff(DateInterval.Day, LicenseLastCommunication, Now, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)
        End If
        If IsDate(LicenseLastCall_AsText) Then
            LicenseLastCall = DateTime.Parse(LicenseLastCall_AsText)
            LastCallinDays = DateDiff(DateInterval.Day, LicenseLastCall, Now, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)
        End If
        ' Compares how long ago the last attempt was made with how long ago the server last
        ' answered. Example: last call 0 days ago and last answer 12 days ago gives |0 - 12| = 12,
        ' which is over 10 and sets ServerCommunicationProblem. Note that the same variable is
        ' reused, and this difference is what the later "<= 2" test reads.
        ServerColommunicationProblemThresholdInDays = Math.Abs(LastCallinDays - ServerColommunicationProblemThresholdInDays)
        If ServerColommunicationProblemThresholdInDays > 10 Then
            ServerCommunicationProblem = True
        Else
            ServerCommunicationProblem = False
        End If


        'what is the server answer: how many days to go
        LicenseDaysToGo = CustomMySettings.Retrieve("LicenseDaystogo")
        ' Any stored value of -5 or more collapses to 1. Only values below -5, such as the -30
        ' that CallingHome stores for a bad or silent server, survive. LicenseDaysToGo is
        ' therefore either 1 or below -5 from here on.
        If LicenseDaysToGo >= -5 Then
            LicenseDaysToGo = 1
        End If


        'Server provides the current version, saved in the local settings
        LicenseCurrentVersion = CustomMySettings.Retrieve("LicenseCurrentVersion")


        '' EVALUATE LICENSE
        ''is there no license: load DEFAULT free version
        ''     this could only happen if setting has been lost
        If Trim(License) = String.Empty Then
            ' An empty key gives a good free status and jumps past all date checks straight to the
            ' workspace limit and screen updates.
            LicenseMessage = "Trial License "
            LicenseVersion = CaltaTor_Version.Free_for_personal_use
            LicenseStatus = LicenseStatusEnum.good
            GoTo activateThisLicenseVersion
        End If

        ''no license error :: free version of CaltaTor
        If Not LicenseCheck_skipped Then
            ' Catches an install time equal to now or in the future. It is allowed only if the
            ' server days-to-go is non-negative and the call/answer gap is at most 2 days;
            ' otherwise the version drops to free.
            If DateTime.Compare(Now, LicenseInstalledDate) <= 0 Then
                '   license date is speculative: issued in future
                If LicenseDaysToGo >= 0 And ServerColommunicationProblemThresholdInDays <= 2 Then
                    ' Jumps to the grace-period block. This skips only the downgrade, not the
                    ' later checks.
                    GoTo skipped
                End If
                LicenseMessage = "License verification failed"
                LicenseVersion = CaltaTor_Version.Free_for_personal_use
                LicenseStatus = LicenseStatusEnum.good
            End If
        End If
skipped:
        ''SERVER PROBLEM - GRACE PERIOD
        If Not LicenseCheck_skipped Then
            If ServerCommunicationProblem Then
                ' When the server is considered unreachable, the age comes from the local install
                ' date. DateDiff counts from now to the install date, so an install 40 days ago
                ' yields -40.
                LicenseAgeInMonths = DateDiff("d", Now(), CDate(LicenseInstalledDate))
            Else
                ' When the server is reachable, the value after the collapse above (1 or below -6)
                ' is used instead.
                LicenseAgeInMonths = LicenseDaysToGo
            End If

            ' A paid edition with good status is kept while the value is at most 360; a free or
            ' non-good one is tested against 30. Either way a value over the limit switches to
            ' free with good status and the message "License expired".
            If Not LicenseVersion = CaltaTor_Version.Free_for_personal_use And LicenseStatus = LicenseStatusEnum.good Then
                If LicenseAgeInMonths > 360 Then
                    'expired
                    LicenseMessage = "License expired"
                    LicenseVersion = CaltaTor_Version.Free_for_personal_use
                    LicenseStatus = LicenseStatusEnum.good
                Else
                    LicenseMessage = "License verification succeeded"
                    LicenseStatus = LicenseStatusEnum.good
                End If
            Else
                If LicenseAgeInMonths > 30 Then
                    'trial is expired
                    LicenseMessage = "License expired"
                    LicenseVersion = CaltaTor_Version.Free_for_personal_use
                    LicenseStatus = LicenseStatusEnum.good
                Else
                    LicenseMessage = "Trial license verification succeeded"
                    LicenseStatus = LicenseStatusEnum.good
                End If
            End If


            '''' license alerts messages
            If Not ServerCommunicationProblem And Not LicenseVersion = CaltaTor_Version.Free_for_personal_use Then

                'behind which number does an alert start to show
                LicenseAlert = LicenseDaysToGo
                ' Runs only for a paid edition with a working server. Because of the collapse
                ' above, LicenseAlert is 1 or below -5, so in practice it either leaves the
                ' license alone or takes the expiry branch.
                Select Case LicenseAlert
                    Case Is > 0 And LicenseAgeInMonths <= 30
                        LicenseAlertText = String.Empty
                    ' A days-to-go of zero or less downgrades to free at runtime, resets the
                    ' edition text and workspace limit, logs the switch and shows a small info
                    ' panel.
                    Case Is <= 0
                        LicenseAlertText = String.Empty
                        LicenseMessage = "License expired"
                        LicenseVersion = CaltaTor_Version.Free_for_personal_use
                        LicenseStatus = LicenseStatusEnum.good
                        LicenseAsText = "Free"
                        MaxWorkspacesPossible = 1
                        ' The log entry records the new edition text for the current workspace.
                        LogFileAddEntry_main("License switched to", 1, LicenseAsText, Workspace.Workspace_Current_Index)
                        Form_InformationPanelSmall.InfoMiniPanel("License changed to " & LicenseAsText, "Done", False, True, True, False, True)
                    Case Else
                        LicenseAlertText = String.Empty
                End Select

            Else
                LicenseAlertText = String.Empty
            End If
        End If


activateThisLicenseVersion:
        'workspace limitation handling
        Dim FinalUsersCount As Integer = Workspace_Count()

        ' The limit counts as reached when the number of workspaces equals the maximum. For
        ' example, basic allows 2, so 2 existing workspaces disable Mount_Workspace_Button in
        ' GUISettingForLicenseAndWorkspaceType.
        If FinalUsersCount >= MaxWorkspacesPossible Then
            MaxWorkspacesReached = True
        Else
            MaxWorkspacesReached = False
        End If


        'set the overview page textboxes
        Select Case LicenseStatus
            Case LicenseStatusEnum.trial
                ' Each status writes the edition text, the matching LicenseText entry and any
                ' alert text. A status outside the four listed cases leaves the label unchanged.
                Form_CaltaTor.LicenseStatus.Text = LicenseAsText & " - License Status: " & LicenseText.trial & LicenseAlertText
            Case LicenseStatusEnum.expired
                Form_CaltaTor.LicenseStatus.Text = LicenseAsText + " - License Status: " & LicenseText.expired & LicenseAlertText
            Case LicenseStatusEnum.good
                Form_CaltaTor.LicenseStatus.Text = LicenseAsText + " - License Status: " & LicenseText.good & LicenseAlertText
            Case LicenseStatusEnum.cloned
                Form_CaltaTor.LicenseStatus.Text = LicenseAsText + " - License Status: " & LicenseText.cloned & LicenseAlertText
        End Select

        ' The edition label is overwritten here; GUISettingForLicenseAndWorkspaceType overwrites
        ' it again with its own "Version:" text and version line.
        Form_CaltaTor.ThisVersion_label.Text = LicenseAsText
        Form_CaltaTor.ThisVersion_label.Refresh()

        ' The final message (success, expired, trial or failure) goes to the system log without
        ' extra flags.
        Code_Base.SystemLog(LicenseMessage, False)
    End Sub
    ''' <summary>
    ''' Turns a storage license into a yes/no for storage access and shows an optional prompt. The
    ''' helper fills the shared storage server slots and short_workspace_id_root as a side effect.
    ''' An expired license inside its grace period still returns True. Invalid and grace-expired
    ''' licenses return False.
    ''' </summary>
    Function LicenseVerify_GetCaltaTorStorageAccessCoordinates(StorageLicense As String, showMessages As Boolean, _
                                                              ByRef short_workspace_id_root As String) As Boolean

        ' The helper contacts the server and sets the GlobalVariables storage slots before this
        ' method decides anything.
        Dim StorageLicenseStatus As StorageLicenseStatusEnum = LicenseVerify_GetCaltaTorStorageAccessCoordinates_helper(StorageLicense, short_workspace_id_root)

        ' Only good and expired (grace period) grant access. The message boxes only run when
        ' showMessages is True, so silent callers get the same result.
        Select Case StorageLicenseStatus
            Case StorageLicenseStatusEnum.good
                Return True
            Case StorageLicenseStatusEnum.Invalid
                If showMessages Then
                    If MessageBox.Show("This is not a valid storage license." & vbCrLf & vbCrLf & _
                                       "Go to our website and buy storage now?", "CaltaTor® Storage' ", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                        OpenWithSystem("http://www.vendor.example")
                    End If
                End If
                Return False
            Case StorageLicenseStatusEnum.expired
                If showMessages Then
                    If MessageBox.Show("The storage license is expired. There is a grace period. Backup your data or extend your license." & vbCrLf & vbCrLf & _
                                       "Contact support now?", "CaltaTor® Storage' ", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                        OpenWithSystem("http://www.vendor.example")
                    End If
                End If
                ' Access continues during the grace period; the prompt only asks the user to back
                ' up or extend.
                Return True
            ' Once the grace period is also over, access is refused and only an OK box is shown.
            Case StorageLicenseStatusEnum.GracePeriodExpired
                If showMessages Then
                    MessageBox.Show("The storage license is expired. Also the grace period is expired.", "CaltaTor® Storage' ", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
                Return False
        End Select

        ' Reached only for a status outside the four cases, which also denies access.
        Return False

    End Function
    ''' <summary>
    ''' Checks a storage key first with local decoding, then with the server. A good answer fills
    ''' three server slots (IP, port, login, password), the storage sizes and the expiry flags into
    ''' GlobalVariables. Every failure path clears the server slots and returns Invalid.
    ''' </summary>
    Function LicenseVerify_GetCaltaTorStorageAccessCoordinates_helper(StorageLicense As String, _
                                                                     ByRef short_workspace_id_root As String) As StorageLicenseStatusEnum

        Dim ServerAnswerArray() As String
        Dim StorageLicenseStatus As StorageLicenseStatusEnum = StorageLicenseStatusEnum.Invalid
        Dim ServerAnswer As String

        ' Keys that License_Decode cannot read are rejected without any network call.
        If License_Decode(StorageLicense) = False Then
            Storage_EmptyServerCoordinates()
            StorageLicenseStatus = StorageLicenseStatusEnum.Invalid
        Else
            ' The server answer is a "|"-separated list. An empty answer means no reply.
            ServerAnswer = OffloadToServer.CallCaltaTorServer(80, String.Empty, -1, String.Empty, StorageLicense, short_workspace_id_root)
            If ServerAnswer <> String.Empty Then
                ServerAnswerArray = ServerAnswer.Split("|")
                Try
                    ' A first field of "-1" is the server's rejection. Exit Try skips the parsing,
                    ' and the status stays Invalid.
                    If ServerAnswerArray(0) = "-1" Then
                        Storage_EmptyServerCoordinates()
                        StorageLicenseStatus = StorageLicenseStatusEnum.Invalid
                        Exit Try
                    End If

                    ' Field 0 is handed back to the caller through the ByRef
                    ' short_workspace_id_root.
                    short_workspace_id_root = ServerAnswerArray(0)

                    ' Fields 1 to 12 fill slots 1 to 3 in groups of four: IP, port, login,
                    ' password. Slot 0 of each array is never written here. An answer shorter than
                    ' 17 fields throws IndexOutOfRange and ends in the Catch.
                    GlobalVariables.CaltaTorStorage_Server_IP(1) = ServerAnswerArray(1)
                    GlobalVariables.CaltaTorStorage_Server_Port(1) = ServerAnswerArray(2)
                    GlobalVariables.CaltaTorStorage_Server_Login(1) = ServerAnswerArray(3)
                    GlobalVariables.CaltaTorStorage_Server_Password(1) = ServerAnswerArray(4)

                    GlobalVariables.CaltaTorStorage_Server_IP(2) = ServerAnswerArray(5)
                    GlobalVariables.CaltaTorStorage_Server_Port(2) = ServerAnswerArray(6)
                    GlobalVariables.CaltaTorStorage_Server_Login(2) = ServerAnswerArray(7)
                    GlobalVariables.CaltaTorStorage_Server_Password(2) = ServerAnswerArray(8)

                    GlobalVariables.CaltaTorStorage_Server_IP(3) = ServerAnswerArray(9)
                    GlobalVariables.CaltaTorStorage_Server_Port(3) = ServerAnswerArray(10)
                    GlobalVariables.CaltaTorStorage_Server_Login(3) = ServerAnswerArray(11)
                    GlobalVariables.CaltaTorStorage_Server_Password(3) = ServerAnswerArray(12)

                    ' Fields 13 to 16 must be integers; CInt throws on other text, which sends the
                    ' answer to the Catch.
                    GlobalVariables.CaltaTorStorage_SizeTotal_MB = CInt(ServerAnswerArray(13))
                    GlobalVariables.CaltaTorStorage_SizeUsed_MB = CInt(ServerAnswerArray(14))
                    GlobalVariables.CaltaTorStorage_isExpired = CInt(ServerAnswerArray(15))
                    GlobalVariables.CaltaTorStorage_GracePeriodisAlsoExpired = CInt(ServerAnswerArray(16))

                    ' Flags 1/0 mean expired but still within grace; 1/1 mean the grace period is
                    ' also over.
                    If GlobalVariables.CaltaTorStorage_isExpired = 1 And GlobalVariables.CaltaTorStorage_GracePeriodisAlsoExpired = 0 Then
                        StorageLicenseStatus = StorageLicenseStatusEnum.expired
                    End If
                    If GlobalVariables.CaltaTorStorage_isExpired = 1 And GlobalVariables.CaltaTorStorage_GracePeriodisAlsoExpired = 1 Then
                        StorageLicenseStatus = StorageLicenseStatusEnum.GracePeriodExpired
                    End If
                    ' Only 0/0 gives good. Any other combination, such as 0/1, leaves the status
                    ' Invalid but does not clear the slots filled above.
                    If GlobalVariables.CaltaTorStorage_isExpired = 0 And GlobalVariables.CaltaTorStorage_GracePeriodisAlsoExpired = 0 Then
                        StorageLicenseStatus = StorageLicenseStatusEnum.good
                    End If

                Catch ex As Exception
                    ' Any parsing failure wipes the half-filled slots, so no partial coordinates
                    ' remain.
                    Storage_EmptyServerCoordinates()
                    StorageLicenseStatus = StorageLicenseStatusEnum.Invalid
                End Try
            Else
                Storage_EmptyServerCoordinates()
                StorageLicenseStatus = StorageLicenseStatusEnum.Invalid
            End If
        End If

        Return StorageLicenseStatus

    End Function
    ''' <summary>
    ''' Blanks the IP, login, password and port in slots 1 to 3. It does not touch the storage
    ''' sizes, expiry flags or short_workspace_id_root.
    ''' </summary>
    Private Sub Storage_EmptyServerCoordinates()
        GlobalVariables.CaltaTorStorage_Server_IP(1) = ""
        GlobalVariables.CaltaTorStorage_Server_IP(2) = ""
        GlobalVariables.CaltaTorStorage_Server_IP(3) = ""
        GlobalVariables.CaltaTorStorage_Server_Login(1) = ""
        GlobalVariables.CaltaTorStorage_Server_Login(2) = ""
        GlobalVariables.CaltaTorStorage_Server_Login(3) = ""
        GlobalVariables.CaltaTorStorage_Server_Password(1) = ""
        GlobalVariables.CaltaTorStorage_Server_Password(2) = ""
        GlobalVariables.CaltaTorStorage_Server_Password(3) = ""
        GlobalVariables.CaltaTorStorage_Server_Port(1) = ""
        GlobalVariables.CaltaTorStorage_Server_Port(2) = ""
        GlobalVariables.CaltaTorStorage_Server_Port(3) = ""
    End Sub
    ''' <summary>
    ''' Builds an encrypted key in the layout License_Decode expects: creation time, expiration, a
    ''' 10-character random part and the edition number, joined by "@". Trial keys expire after 30
    ''' days, others after one year. Keys are produced only while a debugger is attached; otherwise
    ''' it returns an empty string.
    ''' </summary>
    Function LicenseGenerate(LicenseType As CaltaTor_Version, Trial As Boolean, showMessage As Boolean) As String

        Dim License As String
        Dim licenseCreated As DateTime
        Dim licenseExpiration As DateTime
        Dim NoLicense As String
        Dim LicenseKlartext As String
        Dim LicenseVersionInt As Integer
        Dim Security As New Security

        'licenses are only generated while debugging
        If Not Debugger.IsAttached Then
            ' Without a debugger the result is empty, which LicenseVerify treats as a default free
            ' license.
            NoLicense = String.Empty
        Else
            licenseCreated = Now
            If Trial Then
                ' The expiration date is written into the key, but LicenseVerify does not read it;
                ' expiry there comes from the install date and the server days-to-go.
                licenseExpiration = DateAdd(DateInterval.Day, 30, Now)
            Else
                licenseExpiration = DateAdd(DateInterval.Year, 1, Now)
            End If

            Dim RandomPart As String
            ' The random part makes two keys generated in the same second for the same edition
            ' differ.
            RandomPart = Code_Base.GenerateRandomString(10, False)
            LicenseVersionInt = Convert.ToInt32(LicenseType)

            ' Dates are joined using their default text form, and License_Decode reads them back
            ' with CDate. Generation and decoding therefore need the same culture settings to
            ' round-trip.
            LicenseKlartext = String.Concat(licenseCreated, "@", licenseExpiration, "@", RandomPart, "@", LicenseVersionInt)
            License = Security.encryptString(LicenseKlartext)

            ' With showMessage the key is also put on the clipboard (not kept after the process
            ' exits) and confirmed with a box.
            If showMessage Then
                Clipboard.SetDataObject(License, False)
                MsgBox("pasted to clipboard", MsgBoxStyle.OkOnly)
            End If
            Return License
        End If

        ' Reached only when no debugger is attached.
        Return NoLicense

    End Function
    ''' <summary>
    ''' Compares the version the server last reported, stored by CallingHome as
    ''' LicenseCurrentVersion, with the built-in version string and offers a download if the
    ''' server's is newer. A malformed or missing stored version throws while splitting or indexing;
    ''' the Catch then reports the failure through a background call home.
    ''' </summary>
    Sub NewVersionHandling()

        Dim ClientVersion As String
        Dim ClientVersionArray() As String
        Dim SelfReportVersionArray() As String

        Try
            ' An empty setting splits into a single empty element, so accessing index 1 below
            ' throws and the Catch runs.
            ClientVersion = CustomMySettings.Retrieve("LicenseCurrentVersion")
            ClientVersionArray = Split(ClientVersion, ".")
            SelfReportVersionArray = Split("14.10.2803", ".")
            ' All three tests must pass: major and minor at least equal and build strictly
            ' greater. For example, "14.11.2900" prompts, while "15.0.1" does not, because minor 0
            ' is below 10.
            If Val(ClientVersionArray(0)) >= Val(SelfReportVersionArray(0)) And
                Val(ClientVersionArray(1)) >= Val(SelfReportVersionArray(1)) And
                Val(ClientVersionArray(2)) > Val(SelfReportVersionArray(2)) Then
                ' Guards against an identical string, which the strict build test already
                ' excludes.
                If Not ClientVersion = "14.10.2803" Then
                    If MessageBox.Show("New Version available: " & ClientVersion & vbCr & "You are on Version: 14.10.2803" & vbCrLf & vbCrLf &
                   "Download the NEW CaltaTor Version?", "New CaltaTor® Version available' ", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                        OpenWithSystem("http://www.vendor.example")
                    End If
                End If
            End If
        Catch ex As Exception
            'tell the server that the version compare failed
            Thread_CallingHome("Version compare failed: 14.10.2803")
        End Try

    End Sub
    ''needs to be called after setting the user
    Sub GUISettingForLicenseAndWorkspaceType(CheckUsersInWorkspace As Boolean, _
                                             NumberOfCurrentUsersInWorkspace As Integer)

        ''CONTACT UPDATE
        Dim EnableCustomerTabs As Boolean = True

        '' ADMIN UPDATE
        Dim EnableDeleteUser As Boolean = False
        Dim EnableReestablishAdmin As Boolean = True
        Dim ReestablishAdmin_AllowedUser As String

        'LICENSE
        Dim LicenseString As String
        Dim LicenseKey As String
        Dim LicenseMessage As String = String.Empty
        Dim LicenseCreatedDate As Date
        Dim LicenseStatus As LicenseStatusEnum
        Dim LicenseVersion As CaltaTor_Version
        Dim MaxWorkspacesReached As Boolean
        Dim MaxNumberOfUsersAllowed As Integer

        'STORAGE
        Dim QuickLinksEnabled As Boolean = True
        Dim GenerateLicense As Boolean = False
        Dim StorageSettingsActive As Boolean = True


        'LICENSE
        Form_CaltaTor.AboutLabel.Text = GlobalVariables.CaltaTor_About & vbCrLf & vbCrLf & vbCrLf & "Client ID: " & UserLocalData.ThisComputerMACCPU
        ' Starts the label text; the edition name is appended by the Select below.
        LicenseString = "Version: "
        LicenseKey = CustomMySettings.Retrieve("LicenseKey")
        ' Verifies the stored key again, including a background call home. Only
        ' MaxWorkspacesReached is used afterwards. The feature switches below follow
        ' LicenseIdentification.WhoAmI, which License_Active sets before calling this method.
        LicenseVerify(True, LicenseKey, LicenseVersion, LicenseStatus, LicenseMessage, LicenseCreatedDate, MaxWorkspacesReached)

        ' Sets per-edition flags. Enterprise and professional get quick links and customer tabs
        ' with 10 and 5 users per workspace. Basic gets neither and 0 users. Free also hides the
        ' storage settings and shows the license-generation tab.
        Select Case LicenseIdentification.WhoAmI
            Case CaltaTor_Version.Enterprise
                LicenseString = LicenseString & "Corporate"
                GenerateLicense = False
                QuickLinksEnabled = True
                EnableCustomerTabs = True
                MaxNumberOfUsersAllowed = 10
            Case CaltaTor_Version.Professional
                LicenseString = LicenseString & "Professional"
                GenerateLicense = False
                QuickLinksEnabled = True
                EnableCustomerTabs = True
                MaxNumberOfUsersAllowed = 5
            Case CaltaTor_Version.Basic
                LicenseString = LicenseString & "Basic"
                GenerateLicense = False
                QuickLinksEnabled = False
                EnableCustomerTabs = False
                MaxNumberOfUsersAllowed = 0
            Case Else
                LicenseString = LicenseString & "Free"
                StorageSettingsActive = False
                GenerateLicense = True
                QuickLinksEnabled = False
                EnableCustomerTabs = False
                MaxNumberOfUsersAllowed = 0
        End Select

        'ADMIN
        If Workspace.WS_Type(Workspace.Workspace_Current_Index) = Workspace_Type.MultiUser Then
            ' Only an Admin role on a multi-user workspace can see the delete-user button; a
            ' single-user workspace always hides it.
            ReestablishAdmin_AllowedUser = UserIdentityRecord.LocalUser.UIR_Role
            If ReestablishAdmin_AllowedUser = CStr(UserIdentityRoles.Admin) Then
                EnableDeleteUser = True
            Else
                EnableDeleteUser = False
            End If
        Else
            EnableDeleteUser = False
        End If

        Form_CaltaTor.ThisVersion_label.Text = LicenseString

        'EVALUATE LICENSE
        If Workspace.Workspace_Current_Index = 0 Or Workspace.WS_Type(Workspace.Workspace_Current_Index) = Workspace_Type.MultiUser Then
            'nothing
        Else
            ' Outside workspace 0 and multi-user workspaces, quick links and customer tabs are
            ' turned off whatever the edition allows.
            QuickLinksEnabled = False
            EnableCustomerTabs = False
        End If
        ' Appends the built-in version string beneath the edition name, replacing the text
        ' LicenseVerify put in the same label.
        Form_CaltaTor.ThisVersion_label.Text = Form_CaltaTor.ThisVersion_label.Text & vbCrLf & vbCrLf & "14.10.2803"


        Form_CaltaTor.DeleteUser_Button.Visible = EnableDeleteUser
        Form_CaltaTor.ReestablisAdmin_Button.Visible = EnableReestablishAdmin
        ' Tab indexes 5, 3 and 4 are fixed positions in the form's tab controls; reordering those
        ' tabs changes what these lines switch.
        Form_CaltaTor.SuperTabControl1.Tabs(5).Visible = GenerateLicense
        Form_CaltaTor.SuperTabControl3.Tabs(3).Enabled = QuickLinksEnabled
        Form_CaltaTor.SuperTabControl3.Tabs(4).Enabled = EnableCustomerTabs

        'EVALUATE USER
        'check multi user version user limitations or force user to upgrade
        If CheckUsersInWorkspace = True Then
            ' The user limit is checked only when the caller asks, only for professional or
            ' enterprise, and only in a multi-user workspace. A count above the limit, such as 6
            ' users under professional's 5, triggers the upgrade prompt. Nothing is blocked here.
            If LicenseIdentification.WhoAmI = CaltaTor_Version.Professional Or
                LicenseIdentification.WhoAmI = CaltaTor_Version.Enterprise Then
                If (NumberOfCurrentUsersInWorkspace > MaxNumberOfUsersAllowed) Then
                    'more users as allowed in workspace
                    If Workspace.WS_Type(Workspace.Workspace_Current_Index) = Workspace_Type.MultiUser Then
                        If MessageBox.Show("You have exceeded the maximum number of users in the current workspace." & vbCrLf & vbCrLf &
                                       "Solutions: (1) Delete some users and ensure that no more than " & MaxNumberOfUsersAllowed & " users are admitted to a single workspace. " &
                                       "(2) Upgrade to a different version." & vbCrLf & vbCrLf &
                                       "Upgrade now?", "New CaltaTor® upgrade now' ", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                            OpenWithSystem("http://www.vendor.example")
                        End If
                    End If
                End If
            End If
        End If


        ' Mounting a new workspace is blocked once LicenseVerify reports the edition's workspace
        ' limit reached.
        If MaxWorkspacesReached Then
            Form_CaltaTor.Mount_Workspace_Button.Enabled = False
        Else
            Form_CaltaTor.Mount_Workspace_Button.Enabled = True
        End If

        'EVALUATE WORKSPACE & LICENSE
        Dim Store_Type As StorageTabTypeSelectionValues = Code_UserHandling.tabs_StorageWhichTabIsSelected()
        ' The currently selected storage type and expert mode decide below whether team functions
        ' are shown for enterprise and professional.
        Dim Store_Expert As StorageTabExpertSelectionValues = Code_UserHandling.tabs_StorageExpertWhichTabIsSelected()
        Dim UpgradeVisible As Boolean
        ' Enterprise and professional enable all three storage types and the team functions. Team
        ' functions are shown unless a Windows share is in simple mode. Basic and free disable
        ' SFTP and team functions and show the upgrade link; only basic keeps the expert tab.
        Select Case LicenseIdentification.WhoAmI
            Case CaltaTor_Version.Enterprise

                Code_UserHandling.tabs_StorageExpertTabEnable(True)

                'show team functions
                Code_UserHandling.tabs_StorageTeamFunctionsEnabled(True)
                Select Case Store_Type
                    Case StorageTabTypeSelectionValues.WindowsShare
                        If Store_Expert = StorageTabExpertSelectionValues.Simple Then
                            Code_UserHandling.tabs_StorageTeamFunctionsVisible(False)
                        Else
                            Code_UserHandling.tabs_StorageTeamFunctionsVisible(True)
                        End If
                    Case StorageTabTypeSelectionValues.SFTP
                        Code_UserHandling.tabs_StorageTeamFunctionsVisible(True)
                    Case StorageTabTypeSelectionValues.CaltaTor
                        Code_UserHandling.tabs_StorageTeamFunctionsVisible(True)
                End Select

                'enable, all 3 main tabs
                Code_UserHandling.tabs_StorageTabEnable(StorageTabTypeSelectionValues.WindowsShare, True)
                Code_UserHandling.tabs_StorageTabEnable(StorageTabTypeSelectionValues.SFTP, True)
                Code_UserHandling.tabs_StorageTabEnable(StorageTabTypeSelectionValues.CaltaTor, True)

                UpgradeVisible = False

            Case CaltaTor_Version.Professional

                Code_UserHandling.tabs_StorageExpertTabEnable(True)

                'show team functions
                Code_UserHandling.tabs_StorageTeamFunctionsEnabled(True)
                Select Case Store_Type
                    Case StorageTabTypeSelectionValues.WindowsShare
                        If Store_Expert = StorageTabExpertSelectionValues.Simple Then
                            Code_UserHandling.tabs_StorageTeamFunctionsVisible(False)
                        Else
                            Code_UserHandling.tabs_StorageTeamFunctionsVisible(True)
                        End If
                    Case StorageTabTypeSelectionValues.SFTP
                        Code_UserHandling.tabs_StorageTeamFunctionsVisible(True)
                    Case StorageTabTypeSelectionValues.CaltaTor
                        Code_UserHandling.tabs_StorageTeamFunctionsVisible(True)
                End Select

                'enable, all 3 main tabs
                Code_UserHandling.tabs_StorageTabEnable(StorageTabTypeSelectionValues.WindowsShare, True)
                Code_UserHandling.tabs_StorageTabEnable(StorageTabTypeSelectionValues.SFTP, True)
                Code_UserHandling.tabs_StorageTabEnable(StorageTabTypeSelectionValues.CaltaTor, True)

                UpgradeVisible = False

            Case CaltaTor_Version.Basic

                ' Basic differs from free only by keeping the expert tab enabled.
                Code_UserHandling.tabs_StorageExpertTabEnable(True)

                'hide team functions
                Code_UserHandling.tabs_StorageTeamFunctionsEnabled(False)
                Code_UserHandling.tabs_StorageTeamFunctionsVisible(False)

                'enable, WS & DR only
                Code_UserHandling.tabs_StorageTabEnable(StorageTabTypeSelectionValues.WindowsShare, True)
                Code_UserHandling.tabs_StorageTabEnable(StorageTabTypeSelectionValues.SFTP, False)
                Code_UserHandling.tabs_StorageTabEnable(StorageTabTypeSelectionValues.CaltaTor, True)

                UpgradeVisible = True

            Case Else

                Code_UserHandling.tabs_StorageExpertTabEnable(False)

                'hide team functions
                Code_UserHandling.tabs_StorageTeamFunctionsEnabled(False)
                Code_UserHandling.tabs_StorageTeamFunctionsVisible(False)

                'enable, WS & DR only
                Code_UserHandling.tabs_StorageTabEnable(StorageTabTypeSelectionValues.WindowsShare, True)
                Code_UserHandling.tabs_StorageTabEnable(StorageTabTypeSelectionValues.SFTP, False)
                Code_UserHandling.tabs_StorageTabEnable(StorageTabTypeSelectionValues.CaltaTor, True)

                UpgradeVisible = True

        End Select
        Form_Setup_Workspace.SetupUpgradeLinkLabel2.Visible = UpgradeVisible


        'disable special buttons after mounting
        If Workspace.Workspace_Action = WorkspaceAction.Edit Then
            ' Runs after the per-edition settings so that editing an existing workspace always
            ' ends with team functions and SFTP disabled, even on editions that allow them.
            Code_UserHandling.tabs_StorageTeamFunctionsEnabled(False)
            Code_UserHandling.tabs_StorageTabEnable(StorageTabTypeSelectionValues.SFTP, False)
        End If


        ' The license generator, sync panel and ID change group appear only while a debugger is
        ' attached, matching LicenseGenerate, which also works only then.
        If Debugger.IsAttached Then
            Form_CaltaTor.GenerateLicense_GroupBox.Visible = True
            Form_CaltaTor.Sync_Panel.Visible = True
            Form_CaltaTor.ChangeID_GroupBox.Visible = True
        Else
            Form_CaltaTor.GenerateLicense_GroupBox.Visible = False
            Form_CaltaTor.Sync_Panel.Visible = False
            Form_CaltaTor.ChangeID_GroupBox.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' Starts one background thread per call that runs CallingHomeThread.CallingHome with the user
    ''' name, machine ID, key and action text. The thread is not awaited or tracked, so callers
    ''' continue immediately and several check-ins can overlap.
    ''' </summary>
    Sub Thread_CallingHome(Action As String)

        ' Loads the key from settings only if none is set yet, so a key set in memory by
        ' License_Active takes precedence over the stored one.
        If LicenseIdentification.LicenseKey.Length = 0 Then
            LicenseIdentification.LicenseKey = CustomMySettings.Retrieve("LicenseKey").ToString
        End If

        ' Values are copied into the object before the thread starts, so later changes to
        ' LicenseIdentification or UserLocalData do not affect this call.
        Dim MyCall As CallingHomeThread = New CallingHomeThread(UserLocalData.Username, UserLocalData.ThisComputerMACCPU, LicenseIdentification.LicenseKey, Action)
        Dim serverCommunicator As New Thread(AddressOf MyCall.CallingHome)
        serverCommunicator.Start()
    End Sub
    ''' <summary>
    ''' Holds the data for one server check-in and the socket helpers it uses. CallingHome runs on
    ''' the worker thread started by Thread_CallingHome and reports its results only by writing
    ''' settings and GlobalVariables.AllowCallingHome.
    ''' </summary>
    Public Class CallingHomeThread

        ''' <summary>
        ''' Set once in the constructor and read by the thread; nothing changes them afterwards.
        ''' </summary>
        Private UserName As String
        Private ThisComputerMACCPU As String
        Private LicenseKey As String
        Private Action As String

        Sub New(UserName As String, ThisComputerMACCPU As String, LicenseKey As String, Action As String)
            Me.UserName = UserName
            Me.ThisComputerMACCPU = ThisComputerMACCPU
            Me.LicenseKey = LicenseKey
            Me.Action = Action
            'send action and username

        End Sub

        ''' <summary>
        ''' An HTTP GET variant of the check-in that returns the response body, or an empty string
        ''' on any failure. Thread_CallingHome starts CallingHome, not this function.
        ''' </summary>
        Function CallingHome_not_in_use() As String

            Dim html As String = String.Empty
            Dim source As String = ""

            Dim SessionIdLength As Long
            Dim SessionIdString As String
            Dim ServerUrl As String

            'generation of the user name
            Dim UserName As String
            If IsNothing(Me.UserName) Or Trim(Me.UserName) = String.Empty Then
                UserName = "n.a."
            Else
                UserName = UserLocalData.Username
            End If
            SessionIdLength = Me.ThisComputerMACCPU.Length

            SessionIdString = LicenseKey
            ' The key travels as "action_version_key", URL-encoded so separators and symbols
            ' survive in the query string.
            SessionIdString = Action & "_" & "14.10.2803" & "_" & SessionIdString
            SessionIdString = System.Web.HttpUtility.UrlEncode(SessionIdString)

            ' The query carries the local IPv4 address, the encoded key, the machine ID and the
            ' Unix time.
            ServerUrl = "http://customer.vendor.example/stat/?"
            ServerUrl = ServerUrl & "ip=" & Code_UserHandling.GetIPv4Address()
            ServerUrl = ServerUrl & "&licenseKey=" & SessionIdString
            ServerUrl = ServerUrl & "&pcId=" & Me.ThisComputerMACCPU
            ServerUrl = ServerUrl & "&timeOfDay=" & TimeToUnix(Now)


            ' Send a request to the url and will get html that contain all the page source
            Try
                Dim loGetRequest As System.Net.HttpWebRequest
                Dim loGetResponse As System.Net.HttpWebResponse
                ' WebRequest.Create returns an HttpWebRequest for an http address; GetResponse
                ' blocks until the server answers or throws.
                loGetRequest = System.Net.WebRequest.Create(ServerUrl)
                loGetResponse = loGetRequest.GetResponse()
                ' read returned html stream
                Using reader As System.IO.StreamReader =
                        New System.IO.StreamReader(loGetResponse.GetResponseStream())
                    source = reader.ReadToEnd()
                End Using
                html = source

            Catch ex As Exception
                ' Any network or parse failure yields an empty string rather than an exception.
                html = String.Empty
            End Try

            Return html

        End Function
        ''' <summary>
        ''' Performs one encrypted check-in over TCP. It opens a socket, agrees on a shared secret
        ''' with the server through modular exponentiation, sends the AES-encrypted request, then
        ''' sends "quit" and closes. A reply "code|days|version" is stored as LicenseDaystogo,
        ''' ServerLastCommunication and LicenseCurrentVersion for LicenseVerify to read later. It
        ''' always returns an empty string; its results are only the stored settings and
        ''' AllowCallingHome.
        ''' </summary>
        Function CallingHome() As String

            Dim Client As System.Net.Sockets.TcpClient
            Dim stream As System.Net.Sockets.NetworkStream


            Dim key As Int64
            Dim keystring As String

            Dim message As String = String.Empty
            Dim message_crypted As String = ""

            Dim responds_crypted As String

            Dim responds As String = String.Empty


            Dim keygross As Int64
            Dim keyklein As String
            ' Modulus for the key exchange; the server must use the same value and the same base
            ' given to Modular_Pow below.
            Const modulo As Long = 1073676287

            Dim SharedSecret As String


            Dim DateLocal_NotUsed As DateTime = Nothing
            Dim answerstring As String

            Dim result_shared As Int64
            Dim result As Int64

            Dim serverDaysToGo As Int64
            Dim licenseIsGood As Boolean
            Dim licenseCurrentVersion As String

            ' Four bytes, enough for the UInt32 the private exponent is built from.
            Dim randomBytes(3) As Byte

            'generation of the user name
            Dim UserName As String
            If IsNothing(Me.UserName) Or Trim(Me.UserName) = String.Empty Then
                UserName = "n.a."
            Else
                UserName = UserLocalData.Username
            End If
            Dim SessionIdLength As Long = Me.ThisComputerMACCPU.Length

            Dim SessionIdString As String = LicenseKey
            SessionIdString = Action & "_" & "14.10.2803" & "_" & SessionIdString
            SessionIdString = System.Web.HttpUtility.UrlEncode(SessionIdString)

            ' The plain-text request uses "name@value" pairs joined by "&", holding the IP,
            ' machine ID, key, action, version and Unix time. It is sent only in encrypted form.
            Dim plain_text As String = "ip@" & GetIPv4Address()
            plain_text = plain_text & "&pcId@" & Me.ThisComputerMACCPU
            plain_text = plain_text & "&licenseKey@" & LicenseKey
            plain_text = plain_text & "&action@" & Action


            plain_text = plain_text & "&version@" & "14.10.2803"


            plain_text = plain_text & "&timeOfDay@" & TimeToUnix(Now)
            ' A fresh client is created here, but Server_Open replaces it with a connected one.
            Client = New System.Net.Sockets.TcpClient
            stream = Nothing

            Const ServerAdresse As String = "license.vendor.example"
            Const Port As Integer = 4711


            Try

                ''this is only showing to the user how long he had to wait for the last callinghome
                CustomMySettings.Store("ServerLastCall", Now.ToString)

                ' ServerLastCall is recorded before connecting, so it changes even when the server
                ' cannot be reached. LicenseVerify compares it with ServerLastCommunication to
                ' detect a server problem.
                If Server_Open(Client, stream, ServerAdresse, Port) = False Then
                    'server down for backup
                    GlobalVariables.AllowCallingHome = True
                    Return String.Empty
                End If

            Catch ex As Exception
                'server down for backup
                GlobalVariables.AllowCallingHome = True
                Return String.Empty
            End Try


            '' exchange of keys ( diffie -hellman )
            '' inital server key exchange to form a new time dependent newkey
            Using rng As New System.Security.Cryptography.RNGCryptoServiceProvider()
                ' Cryptographic random bytes for the private exponent.
                rng.GetBytes(randomBytes)
            End Using
            ' Maps the random UInt32 into the range 1 to 1073676284, so the exponent is never
            ' zero.
            keygross = 1 + (BitConverter.ToUInt32(randomBytes, 0) Mod 1073676284UI)
            ' The public value sent to the server is the base raised to the private exponent,
            ' modulo the constant.
            key = Modular_Pow(16769023, keygross, 1073676287)

            keyklein = key.ToString()

            keystring = "key=" & keyklein


            'AUTH
            responds_crypted = Server_Connect_(Client, stream, keystring)
            ' An empty reply to the key message means authentication failed. The message is not
            ' sent, and the empty response is later handled as no communication.
            If responds_crypted = String.Empty Then
                'no responds from server
                answerstring = String.Empty
            Else
                ' The server's public value must be plain digits; other text makes Convert.ToInt64
                ' throw here, outside any Try.
                result = Convert.ToInt64(responds_crypted)
                ' Both sides reach the same number: the server's value raised to our private
                ' exponent, modulo the constant.
                result_shared = Modular_Pow(result, keygross, modulo)

                ' The shared number is hashed into the text used as the AES key, so the raw number
                ' is never used directly.
                SharedSecret = Filename_GenerateHash(result_shared.ToString())
                'MSG
                keystring = plain_text

                ' Only this encrypted request goes over the wire; the reply is read as plain
                ' "code|days|version" text.
                message_crypted = EncryptAES(keystring, SharedSecret)

                keystring = "message=" & message_crypted

                'send message, receive answer [answercode|answer]
                answerstring = Server_Connect_(Client, stream, keystring)
                ' Kept separately because answerstring is overwritten by the reply to "quit".
                responds = answerstring
            End If


            ' for servers that leave a client open:
            '' send STOP message
            answerstring = Server_Connect_(Client, stream, "quit")


            ''close connection
            Server_Close(Client, stream)

            ''translate answer [answercode|answer]
            Dim answerstring_ As String
            DateLocal_NotUsed = Now
            Try


                ' Splitting an empty reply gives one empty element. That case is handled first,
                ' before any field is read.
                Dim NewString() As String = responds.Split("|")

                ' No reply counts as a server problem. With no earlier contact, or with the last
                ' contact more than 5 days ago, -30 is stored, which LicenseVerify keeps (below
                ' -5) and reads as expired.
                If responds = String.Empty Then

                    'no responds from server
                    ''SERVER PROBLEM - GRACE PERIOD
                    licenseIsGood = False

                    Dim LicenseLastCommunication_AsText As String
                    LicenseLastCommunication_AsText = CustomMySettings.Retrieve("ServerLastCommunication")
                    If Not IsDate(LicenseLastCommunication_AsText) Then
                        'first time no communication
                        serverDaysToGo = -30
                        CustomMySettings.Store("LicenseDaystogo", serverDaysToGo)
                    Else
                        'have communication before
                        If Math.Abs(DateDiff(DateInterval.Day, DateTime.Parse(LicenseLastCommunication_AsText), Now, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)) <= 5 Then
                            ' Within 5 days of the last answer nothing is stored, so the earlier
                            ' LicenseDaystogo stays in force.
                            licenseIsGood = True
                        Else
                            'communication has been interrupted for too long
                            serverDaysToGo = -30
                            CustomMySettings.Store("LicenseDaystogo", serverDaysToGo)
                        End If

                    End If

                Else
                    ' A first field of 1 means the server accepts the license; any other number
                    ' means it does not.
                    If CDbl(NewString(0)) = 1 Then 'license is good
                        licenseIsGood = True
                        ' Days-to-go is 365 plus the server's second field; for example,
                        ' "1|20|..." stores 385.
                        serverDaysToGo = 365 + Int(NewString(1))
                    Else
                        ' A rejected license stores -30, which survives LicenseVerify's collapse
                        ' of values of -5 and above and triggers expiry.
                        licenseIsGood = False
                        serverDaysToGo = -30
                    End If
                    ' The third field is the latest version. NewVersionHandling later compares it
                    ' with the built-in version.
                    licenseCurrentVersion = NewString(2)

                    Dim LicenseLastCommunication_AsText As String
                    LicenseLastCommunication_AsText = CustomMySettings.Retrieve("ServerLastCommunication")
                    ' Both branches store the same three settings. ServerLastCommunication is
                    ' updated only here, so it marks the last real reply.
                    If Not IsDate(LicenseLastCommunication_AsText) Then
                        '' make first time settings
                        CustomMySettings.Store("ServerLastCommunication", Now)
                        CustomMySettings.Store("LicenseDaystogo", serverDaysToGo)
                        CustomMySettings.Store("LicenseCurrentVersion", licenseCurrentVersion)
                    Else
                        CustomMySettings.Store("ServerLastCommunication", Now)
                        CustomMySettings.Store("LicenseDaystogo", serverDaysToGo)
                        CustomMySettings.Store("LicenseCurrentVersion", licenseCurrentVersion)

                    End If
                End If


            Catch ex As Exception
                ' A malformed reply (too few fields or a non-numeric first field) ends here, and
                ' the settings written before the failure stay in place.
                answerstring_ = ex.Message
                'so server reply is not reachable
            End Try


            Select Case responds
                Case "1"
            End Select

            ' Reached after a completed exchange, and also on the early returns where the server
            ' cannot be opened.
            GlobalVariables.AllowCallingHome = True

            Return ""

        End Function
        ''' <summary>
        ''' Converts a local time to seconds since the Unix epoch as text. During daylight saving
        ''' the time is moved back one hour before DateDiff counts the seconds. No other time-zone
        ''' offset is applied.
        ''' </summary>
        Function TimeToUnix(ByVal dteDate As DateTime) As String

            'Detect the OS's daylight saving state.
            If dteDate.IsDaylightSavingTime() Then
                'Adjust the time passed for this.
                dteDate = DateAdd(DateInterval.Hour, -1, dteDate)
            End If

            'Return the time in seconds since 1/1/1970.
            Dim UnixTime As String = _
                CStr(DateDiff(DateInterval.Second, _
                                     #1/1/1970#, _
                                     dteDate))

            ' Whole seconds as a string, ready to append to the request text.
            Return UnixTime

        End Function
        ''' <summary>
        ''' Replaces the ByRef client and stream with a connected TcpClient and its stream,
        ''' returning False on any connection failure. The caller must check the result before using
        ''' the stream.
        ''' </summary>
        Public Function Server_Open(ByRef client As System.Net.Sockets.TcpClient, ByRef stream As System.Net.Sockets.NetworkStream,
                                    server As String, port As Integer) As Boolean
            Try
                ' The TcpClient constructor resolves the host and connects synchronously, throwing
                ' if either step fails.
                client = New System.Net.Sockets.TcpClient(server, port)
                stream = client.GetStream()
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function
        ''' <summary>
        ''' Closes the stream, then the client, and returns False if either call throws, for example
        ''' when the stream was never opened.
        ''' </summary>
        Public Function Server_Close(ByRef Client As System.Net.Sockets.TcpClient, ByRef stream As System.Net.Sockets.NetworkStream) As Boolean
            Try
                stream.Close()
                Client.Close()
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function
        ''' <summary>
        ''' Sends one ASCII message and returns the text of a single read of up to 257 bytes. Longer
        ''' answers are cut at that size, and any failure returns an empty string.
        ''' </summary>
        Public Function Server_Connect_(Client As System.Net.Sockets.TcpClient, stream As System.Net.Sockets.NetworkStream, message As String) As String

            Dim answer As String = String.Empty

            ' Translate the passed message into ASCII and store it as a Byte array.
            Try 'data exchange
                ' Non-ASCII characters become "?" in the encoding, so messages must be plain ASCII
                ' to arrive unchanged.
                Dim data As [Byte]() = _
                        System.Text.Encoding.ASCII.GetBytes(message)


                ' Send the message to the connected server.
                stream.Write(data, 0, data.Length)

                ' Receive the data that happend to be returned.
                data = New Byte(256) {}

                ' A single Read returns whatever has arrived so far, which may be only part of the
                ' server's reply; a closed connection returns 0 bytes and an empty string.
                Dim bytes As Int32 = _
                    stream.Read(data, 0, data.Length)
                answer = _
                    System.Text.Encoding.ASCII.GetString(data, _
                                                         0, _
                                                         bytes)

            Catch e As ArgumentNullException
                System.Console.WriteLine("ArgumentNullException: {0}", e)
                ' Null and socket errors are written to the console and yield an empty answer.
                ' Other exceptions also leave the answer empty.
                answer = String.Empty
            Catch e As Net.Sockets.SocketException
                System.Console.WriteLine("SocketException: {0}", e)
                answer = String.Empty
            Catch ex As Exception
                'no message at all
            End Try

            Return answer


        End Function

    End Class


End Module
