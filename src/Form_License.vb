' Shows a license dialog that opens with the free option chosen and the key box emptied and
' hidden, and shows the key box only while that option is unchecked; Continue just closes the
' form.
Imports System.Windows.Forms.Form

Public Class Form_License
#Region "Private Sub LicenseForm_Load"
  Private Sub LicenseForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
    Me.Text = GlobalVariables.CaltaTorFormHeaderEnterLicense
    LicenseTextBox.Text = String.Empty
    FreeVersionRadioButton.Checked = True
  End Sub
#End Region

#Region "Private Sub ContinueButton_Click"
  Private Sub ContinueButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ContinueButton.Click
    Me.Close()
  End Sub
#End Region

#Region "Private Sub FreeVersionRadioButton_CheckedChanged"
  ''' <summary>
  ''' Runs on both check and uncheck, so the key box's visibility always follows the radio state.
  ''' </summary>
  Private Sub FreeVersionRadioButton_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles FreeVersionRadioButton.CheckedChanged
    If FreeVersionRadioButton.Checked Then
      LicenseTextBox.Visible = False
    Else
      LicenseTextBox.Visible = True
    End If
  End Sub
#End Region

End Class
