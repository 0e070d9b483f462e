<Assembly: CollectionBehavior(DisableTestParallelization:=True)>
<Assembly: TestCollectionOrderer("CaltaTor.Tests.ByName", "CaltaTor.Tests")>
<Assembly: TestCaseOrderer("CaltaTor.Tests.ByName", "CaltaTor.Tests")>

''' <summary>
''' Runs the test classes, and the tests of each, in the order of their names: xunit's own order
''' follows hashes of the assembly's path, so a run elsewhere would take another order.
''' </summary>
Public Class ByName
    Implements ITestCollectionOrderer, Sdk.ITestCaseOrderer

    Public Function OrderTestCollections(collections As IEnumerable(Of Abstractions.ITestCollection)) As IEnumerable(Of Abstractions.ITestCollection) Implements ITestCollectionOrderer.OrderTestCollections
        Return collections.OrderBy(Function(c) c.DisplayName, StringComparer.Ordinal)
    End Function

    Public Function OrderTestCases(Of TTestCase As Abstractions.ITestCase)(testCases As IEnumerable(Of TTestCase)) As IEnumerable(Of TTestCase) Implements Sdk.ITestCaseOrderer.OrderTestCases
        Return testCases.OrderBy(Function(c) c.DisplayName, StringComparer.Ordinal)
    End Function
End Class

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
