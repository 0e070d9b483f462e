''' <summary>
''' Lets the user switch rights on, pick the user or the admin panel, and close the form by saving
''' or cancelling, with that choice recorded in UserIdentityRecord.UserRightsFormActions.
''' </summary>
Public Class Form_UserRights
    Private Sub Form_UserRights_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Me.Text = CaltaTorFormHeaderUserRights
    End Sub
    Private Sub CheckBox_Activate_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox_Activate.CheckedChanged
        ' Unchecking the activate box disables the privileges group box, and with it every control
        ' inside it.
        GroupBox_priviledges.Enabled = CheckBox_Activate.Checked
    End Sub
    Private Sub RadioButton_User_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton_User.CheckedChanged
        ' Each radio handler enables one panel and disables the other, keeping the two panels
        ' opposite.
        User_Panel.Enabled = RadioButton_User.Checked
        Admin_Panel.Enabled = Not RadioButton_User.Checked
    End Sub
    Private Sub RadioButton_Admin_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton_Admin.CheckedChanged
        User_Panel.Enabled = Not RadioButton_Admin.Checked
        Admin_Panel.Enabled = RadioButton_Admin.Checked
    End Sub
    Private Sub Button_Cancel_Click(sender As System.Object, e As System.EventArgs) Handles Button_Cancel.Click
        ' The action is recorded before Close, so it is already set when the form closes.
        UserIdentityRecord.UserRightsFormActions = UserRightsFormActionsEnum.cancel
        Me.Close()
    End Sub
    Private Sub Button_Save_Click(sender As System.Object, e As System.EventArgs) Handles Button_Save.Click
        UserIdentityRecord.UserRightsFormActions = UserRightsFormActionsEnum.save
        Me.Close()
    End Sub
End Class
