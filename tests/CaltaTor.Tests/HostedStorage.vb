Imports MySql.Data.MySqlClient

''' <summary>
''' The local MariaDB (started by tests/servers/start) in the place of CaltaTor storage, and a hosted
''' workspace on it, reached behind the storage licence check: the test gives what an accepted
''' answer of the vendor's server would give (coordinates and root id) and goes on from there.
''' </summary>
Public Module HostedStorage
    ''' <summary>A storage licence as a user types it; no key decodes from it.</summary>
    Public Const Licence As String = "CTS-7F3Q-91KD-22LX"

    Public ReadOnly BoxTexts As New List(Of String)

    ''' <summary>
    ''' A fresh user logged in, with a new table for a new root id (as the vendor's server would
    ''' provide it, from the shipped schema) and a local folder for files. Returns the root id.
    ''' </summary>
    Public Function Begin(ByRef folder As String) As String
        Program.FreshUser()
        BoxTexts.Clear()
        UI.Answer(Function(f) TypeOf f Is Form_Password_CPW, Sub(f) Program.FillCPW(f, "anna", "Secret#1", "Secret#1"))
        Program.StartAndLogIn()
        Dim root = "DR" & DateTime.UtcNow.Ticks.ToString().Substring(6)
        Dim schema = File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Schema", "CaltaTorStorage.sql"))
        Execute(schema.Replace("ROOT_ID", root))
        folder = Path.Combine(Path.GetTempPath(), "caltator-hosted-" & root)
        Directory.CreateDirectory(folder)
        Return root
    End Function

    Public Sub Execute(ByVal sql As String)
        Using conn As New MySqlConnection(ConnectionString), cmd As New MySqlCommand(sql, conn)
            conn.Open()
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>The table's rows as "servernr|file_pathname" (or the given columns), sorted.</summary>
    Public Function Rows(ByVal root As String, Optional ByVal where As String = "file_pathname not like '.CaltaTor.%'",
                         Optional ByVal columns As String = "concat(servernr, '|', file_pathname)") As List(Of String)
        Dim list As New List(Of String)
        Using conn As New MySqlConnection(ConnectionString), cmd As New MySqlCommand("select " & columns & " from " & root & " where " & where, conn)
            conn.Open()
            Using rd = cmd.ExecuteReader()
                While rd.Read()
                    list.Add(rd.GetString(0))
                End While
            End Using
        End Using
        list.Sort(StringComparer.Ordinal)
        Return list
    End Function

    Private ReadOnly Property ConnectionString As String
        Get
            Return "server=127.0.0.1;port=3306;database=workspaces;uid=caltator_sql1;pwd=pw_caltator_sql1;"
        End Get
    End Property

    ''' <summary>What an accepted storage licence leaves: the three servers' coordinates.</summary>
    Public Sub AcceptedStorageAnswer()
        For n As Integer = 1 To 3
            GlobalVariables.CaltaTorStorage_Server_IP(n) = "127.0.0.1"
            GlobalVariables.CaltaTorStorage_Server_Port(n) = "3306"
            GlobalVariables.CaltaTorStorage_Server_Login(n) = "caltator_sql" & n
            GlobalVariables.CaltaTorStorage_Server_Password(n) = "pw_caltator_sql" & n
        Next
    End Sub

    ''' <summary>
    ''' Runs the set-up as it goes on once the storage licence is accepted (password into the set-up
    ''' slot, coordinates given, workspace settings written). Runs on the forms' thread.
    ''' </summary>
    Public Function Create(ByVal name As String, ByVal root As String, Optional ByVal answer As Action = Nothing) As Boolean
        Workspace.Workspace_Action = WorkspaceAction.CreateNew
        Workspace.Workspace_DPW_Action = PasswordAction.DPWSet
        Workspace.Workspace_Current_Index = 0
        Workspace.WS_Name(0) = name
        Dim hash = Code_Password.Password_Generate_fromTextAndKeyfiles("Disk#Pass1", {})
        Assert.True(Code_Password.Password_HandleProcess_DPW(hash, True, {}, "Disk#Pass1"))
        AcceptedStorageAnswer()
        If answer IsNot Nothing Then answer()
        Return Code_FileOperations.Workspace_Write_Settings(name, Workspace_Hoster.CaltaTor, StorageTabTypeSelectionValues.CaltaTor, Licence, root)
    End Function

    ''' <summary>
    ''' Creates and mounts a hosted workspace. The mount inside the creation asks the storage check
    ''' again, which refuses (#8012) once the workspace file is read into a free slot; behind that
    ''' check the test gives the coordinates again and names the slot, as the mount goes on to do,
    ''' mounts it and makes the admin as the creation does after a mount. Returns the slot.
    ''' </summary>
    Public Function CreateAndMount(ByVal root As String, ByVal folder As String) As Integer
        Dim name = "WS" & root
        AnswerSave("CaltaTor - Save the Workspace File", Path.Combine(folder, name & ".CaltaTor"))
        UI.AnswerBox("CaltaTor - Invalid Workspace", "OK")
        Dim slot As Integer
        UI.Run(Sub()
                   Assert.True(Create(name, root))
                   Assert.Contains(UI.Seen, Function(t) t.StartsWith("MessageBoxForm:CaltaTor - Invalid Workspace"))
                   slot = Array.IndexOf(Workspace.WS_ID, Workspace.WS_ID(0), 1)
                   Assert.True(slot > 0)
                   AcceptedStorageAnswer()
                   Workspace.WS_Name(slot) = name
                   Dim combo = Program.MainForm.Workspace_ComboBox
                   combo.Tag = combo.Items.Add(name)
                   combo.SelectedIndex = CInt(combo.Tag)
                   Dim busy, cancel As Boolean
                   Assert.True(Code_FileOperations.Workspace_Mount(name, "", False, False, False, String.Empty, busy, True, False, cancel))
                   Assert.Equal(slot, Workspace.Workspace_Current_Index)
                   Assert.True(Code_FileOperations.Workspace_InitializeAdmin(Workspace.WS_ID(slot)))
               End Sub)
        Return slot
    End Function

    ''' <summary>
    ''' Runs a handler of the main form as its click does (called directly: under Mono the main
    ''' window can stay disabled after the log-in dialog, so PerformClick would not reach it).
    ''' </summary>
    Public Sub Handler(ByVal name As String)
        GetType(Form_CaltaTor).GetMethod(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Program.MainForm, {Program.MainForm, EventArgs.Empty})
    End Sub

    ''' <summary>Waits until the check holds (the log uploads run on threads of their own).</summary>
    Public Sub WaitFor(ByVal check As Func(Of Boolean))
        Dim until = Now.AddSeconds(15)
        Dim holds = Function()
                        Try
                            Return check()
                        Catch busy As IOException ' a log file still being written
                            Return False
                        End Try
                    End Function
        Do Until holds()
            If Now > until Then Assert.True(check(), "waited 15 s")
            Threading.Thread.Sleep(200)
        Loop
    End Sub

    ''' <summary>Selects one file of the file list, as a click does.</summary>
    Public Sub SelectFile(ByVal name As String)
        Dim list = Program.MainForm.LstFiles
        For Each item As ListViewItem In list.Items
            item.Selected = (item.Text = name)
            If item.Text = name Then list.FocusedItem = item
        Next
    End Sub

    Public Function Listed() As String
        Return String.Join(",", Program.MainForm.LstFiles.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text))
    End Function

    ''' <summary>Answers the next message box with that title, noting its text in BoxTexts.</summary>
    Public Sub AnswerBoxNoting(ByVal title As String, ByVal button As String)
        UI.Answer(Function(f) f.Text = title AndAlso f.GetType().Name = "MessageBoxForm",
                  Sub(f)
                      BoxTexts.Add(CStr(f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f)))
                      UI.Click(f, button)
                  End Sub)
    End Sub

    ''' <summary>Answers the next input box with that title with the text.</summary>
    Public Sub AnswerInput(ByVal title As String, ByVal text As String)
        UI.Answer(Function(f) f.Text = title AndAlso f.GetType().Name <> "MessageBoxForm",
                  Sub(f)
                      UI.AllControls(f).OfType(Of TextBox)().First().Text = text
                      UI.Click(f, "OK")
                  End Sub)
    End Sub

    ''' <summary>Answers the save dialog with a path typed into its file name box.</summary>
    Public Sub AnswerSave(ByVal title As String, ByVal file As String)
        UI.Answer(Function(f) f.Text = title, Sub(f)
                                                  UI.AllControls(f).OfType(Of ComboBox)().First(Function(c) c.GetType() Is GetType(ComboBox) AndAlso c.DropDownStyle = ComboBoxStyle.DropDown).Text = file
                                                  UI.Click(f, "Save")
                                              End Sub)
    End Sub
End Module
