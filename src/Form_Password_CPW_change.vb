' Small dialog whose title comes from a shared global string and whose buttons either close it or
' pass the password step to Code_Password.
Option Strict On
Option Explicit On

Public Class Form_Password_CPW_change

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.Close()
    End Sub

    Private Sub Form_Password_change_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = GlobalVariables.CaltaTorFormHeadernewPassword
    End Sub

    Private Sub Login_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Login_OK.Click
        ' The form closes only on a True result; on False it stays open so the entry can be tried
        ' again.
        If Code_Password.Password_HandleProcess_CPW(3) = True Then
            Me.Close()
        End If
    End Sub

End Class
