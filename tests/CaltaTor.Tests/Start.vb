<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>The start of the program as a new user meets it.</summary>
Public Class StartTests

    <Fact>
    Public Sub FirstStartShowsTheClientPasswordSetUp()
        Program.FreshUser()
        Dim setUpShown As Boolean = False
        UI.Answer(Function(f) TypeOf f Is Form_Password_CPW, Sub(f)
                                                                 setUpShown = CType(f, Form_Password_CPW).TextBox_ConfirmPassword.Visible
                                                                 Program.FillCPW(f, "anna", "Secret#1", "Secret#1")
                                                             End Sub)
        Program.StartAndLogIn()
        Assert.True(setUpShown)
        Assert.Equal(GlobalVariables.CPW_AllowAccess_FullClient, GlobalVariables.CPW_AllowAccess_Status)
    End Sub
End Class
