''' <summary>
''' The real program run as its own process (see RealProgram): ending it, a second run reading what
''' the first one wrote, and a second CaltaTor refused.
''' </summary>
Public Class RealProgramTests
    Implements IDisposable

    Public Sub Dispose() Implements IDisposable.Dispose
        RealProgram.DeleteHomes()
    End Sub

    <Fact>
    Public Sub ClosingTheWindowAsksAndYesEndsTheProgram()
        Using caltator As New RealProgram(RealProgram.NewHome())
            caltator.FirstStart("anna", "Secret#1")
            Dim main As String = caltator.Window(RealProgram.MainWindow)

            caltator.Close(main)
            caltator.Window("^Exit CaltaTor$")
            caltator.Click("^No$")
            Assert.False(caltator.Program.WaitForExit(1000))
            Assert.Equal(main, caltator.Window(RealProgram.MainWindow))

            caltator.Close(main)
            caltator.Window("^Exit CaltaTor$")
            caltator.Click("^Yes$")
            Assert.True(caltator.Program.WaitForExit(20000), "CaltaTor still runs after Yes")
            Assert.Equal(0, caltator.Program.ExitCode)
        End Using
    End Sub

    ''' <summary>The log-in dialog (not the set-up) and no second zero-knowledge notice before the licence dialog: the client password and the agreement were read back.</summary>
    <Fact>
    Public Sub ALaterRunReadsTheSettingsTheFirstRunWrote()
        Dim home As String = RealProgram.NewHome()
        Using first As New RealProgram(home)
            first.FirstStart("anna", "Secret#1")
            Threading.Thread.Sleep(1000)
        End Using
        Using later As New RealProgram(home)
            later.TypeInto(later.Window("Authentication"), "anna", "Secret#1")
            later.Click("^OK$")
            later.Window("Enter your license key")
            later.Click("^Continue$")
            later.Window("Workspace setup")
            later.Click("^Cancel$")
            later.Window(RealProgram.MainWindow)
        End Using
    End Sub

    <Fact>
    Public Sub ASecondCaltaTorIsRefused()
        SecondCaltaTorEndsAfterItsExitQuestion("^Yes$")
    End Sub

    <Fact>
    Public Sub ASecondCaltaTorEndsAlsoWhenItsExitQuestionIsAnsweredNo()
        SecondCaltaTorEndsAfterItsExitQuestion("^No$")
    End Sub

    ''' <summary>Starts a second CaltaTor beside a first one and gives the answer to its exit question; only the second may end.</summary>
    Private Shared Sub SecondCaltaTorEndsAfterItsExitQuestion(ByVal answer As String)
        Using first As New RealProgram(RealProgram.NewHome())
            first.Window("Setup a username")
            Using second As New RealProgram(RealProgram.NewHome())
                second.Window("Multiple Instances of CaltaTor detected")
                second.Click("^OK$")
                second.Window("^Exit CaltaTor$")
                second.Click(answer)
                Assert.True(second.Program.WaitForExit(20000), "the second CaltaTor still runs")
            End Using
            Assert.False(first.Program.HasExited)
            first.Window("Setup a username")
        End Using
    End Sub
End Class
