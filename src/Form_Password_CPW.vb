Imports System.Security.Cryptography


''' <summary>
''' Login dialog. A stored CPW_Hash of any length other than exactly 128 characters puts it in setup
''' mode with a confirm field.
''' </summary>
Public Class Form_Password_CPW

    '=====AUTHENTICATION BUTTONS====================================
#Region " OK Button "
    ' ***************************************************************************************************
    ' Sub Login_OK_Button                                                                     SUBROUTINE
    ' Diese Subroutine wird aufgerufen, wenn der Login OK Button geklickt wird.
    ' ***************************************************************************************************
    Private Sub Login_OK_Button(sender As Object, e As EventArgs) Handles Login_OK.Click
        ' CPW_AllowAccess_Status is read only after this call, so keep it first. The info panel
        ' reset and the licence check at the end run whatever the access outcome.
        Password_HandleProcess_CPW(1)

        'WENN ZUGRIFF...
        If CPW_AllowAccess_Status <> CPW_AllowAccess_Nothing Then

            'CaltaTor Hauptfenster einblenden und Login-Formular verstecken:
            Me.Close()
            Form_CaltaTor.Show()

            ' Stays empty and is passed to GetFiles as is. A workspace index of 0 skips all
            ' workspace loading.
            Dim WorkspacePath As String = String.Empty
            Dim blnDriveAvailable As Boolean
            blnDriveAvailable = False

            'ÖFFNE DEN ZULETZT GENUTZTEN WORKSAPCE:
            If Workspace_Current_Index > 0 Then

                ' Only SFTP workspaces need a login here. Other file system types go straight to
                ' the statistics.
                If WS_FileSystemType(Workspace_Current_Index) = FileSystemCommandType.SFTP Then
                    'SFTP LOGIN AUCH BEI STARTSEQUENZ:
                    Dim StatusQuery As Integer = SFTP_LoginLogout(True, Workspace_Current_Index, blnDriveAvailable)
                    ' A status below 3 only warns and writes an audit entry. Statistics and
                    ' document lists still load afterwards.
                    If StatusQuery < 3 Then
                        MessageBox.Show("One or more of the Drives could not be accessed. Make sure all Drives are online. ", "CaltaTor - Mount SFTP Workspace Failure", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        AuditTrailAddEvent("Loading SFTP Workspace", "Failed", "Drive not available")
                    End If
                End If

                'ANFANGSSTATISTIKEN:
                GetSetCaltaTorDriveStatistics(True, True)
                'Reset Folder
                GetFolders(Form_CaltaTor.Tv1.SelectedNode)

                'VOR DER DOKUMENTENANSICHT:
                FillListOfCheckedOutDocuments(True)

                'LISTE DER DOKUMENTE ERSTELLEN UND ERSTES DOKUMENT GGF. ÖFFNEN
                GetFiles(WorkspacePath, True)
                DocumentDetailsShow(True, True, True)
            End If

        End If

        'RAIDQUEUEMODE FALSE
        Form_InformationPanelSmall.InfoMiniPanel("", "", True, True, False, True, True)

        'CaltaTor license key checking online
        Call Thread_CallingHome("login")

    End Sub
#End Region

#Region " Cancel Button "

    ' ***************************************************************************************************
    ' Sub Cancel_Click                                                                        SUBROUTINE
    ' Diese Subroutine wird aufgerufen, wenn der Login Cancel Button geklickt wird.
    ' ***************************************************************************************************
    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel_Button.Click

        If MessageBox.Show("Would you like to exit CaltaTor?", "Exit CaltaTor", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = DialogResult.Yes Then
            Me.Dispose()
            Me.Close()

            'CaltaTor beenden
            ExitCaltaTor = True
            CaltaTor_End()
        Else
            ' Choosing No keeps the dialog shown.
            Me.Show()
        End If

    End Sub
#End Region


#Region " Form Load "

    ' ***************************************************************************************************
    ' Sub Form2_Load                                                                          SUBROUTINE
    ' Diese Subroutine wird aufgerufen, wenn das Formular geladen wird.
    ' ***************************************************************************************************
    Private Sub Form2_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        'PASSWORT-HASH VORHANDEN: LOGIN, SONST EINRICHTUNG
        If CustomMySettings.Retrieve("CPW_Hash").Length = 128 Then
            'login password prompt:
            Me.Text = CaltaTorFormHeaderAuthentication
            'hide input control for confirm password and label:
            TextBox_ConfirmPassword.Visible = False
            PW_Conform_Label.Visible = False
            SetupPassword_Panel.Visible = False
        Else
            'setup mode password prompt:
            Me.Text = CaltaTorFormHeaderAuthenticationInitial
            '...and show hidden controls:
            TextBox_ConfirmPassword.Visible = True
            PW_Conform_Label.Visible = True

            ' The panel was added last to Controls, so it sits at the back of the z-order. Its
            ' colour shows around the inputs instead of covering them.
            SetupPassword_Panel.Visible = True
        End If

        'FELDERINSTIALISIERUNGEN:
        TextBox_Password.Text = String.Empty
        TextBox_ConfirmPassword.Text = String.Empty
        TextBox_Username.Text = String.Empty

        ' Username also has the lowest tab index among the inputs, so it gets first focus by tab
        ' order too.
        TextBox_Username.Focus()

    End Sub

#End Region

End Class
