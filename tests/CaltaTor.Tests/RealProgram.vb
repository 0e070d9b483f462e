Imports System.Runtime.InteropServices
Imports System.Threading

''' <summary>
''' The real program as its own process, started as the README starts it (mono CaltaTor.exe with
''' MONO_IOMAP=all) with its own HOME on its own Xvfb screen, and driven as a user drives it: its
''' windows are found by their names, typed into and clicked with xdotool, and closed the way a
''' window manager closes a window (WM_DELETE_WINDOW).
''' </summary>
Public NotInheritable Class RealProgram
    Implements IDisposable

    Public Const MainWindow As String = "professional data privacy protection"

    Private ReadOnly Screen As Process
    Private ReadOnly Display As String
    Private ReadOnly Output As New Text.StringBuilder
    Public ReadOnly Program As Process

    Private Shared ReadOnly Homes As New List(Of String)

    ''' <summary>A HOME of its own for one user of the program.</summary>
    Public Shared Function NewHome() As String
        Dim home As String = Path.Combine(Path.GetTempPath(), "caltator-home-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(home)
        Homes.Add(home)
        Return home
    End Function

    Public Shared Sub DeleteHomes()
        Homes.ForEach(Sub(home) Directory.Delete(home, True))
        Homes.Clear()
    End Sub

    Public Sub New(ByVal home As String)
        Screen = Process.Start(New ProcessStartInfo("Xvfb", "-displayfd 1 -screen 0 1280x1024x24 -nolisten tcp") With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True})
        Screen.BeginErrorReadLine()
        Display = ":" & Screen.StandardOutput.ReadLine().Trim()
        Dim exe As String = Path.GetFullPath(Path.Combine(Path.GetDirectoryName(New Uri(GetType(RealProgram).Assembly.CodeBase).LocalPath), "..", "..", "..", "..", "..", "src", "bin", "Debug", "net48", "CaltaTor.exe"))
        Dim start As New ProcessStartInfo("mono", """" & exe & """") With {.WorkingDirectory = home, .UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True}
        start.EnvironmentVariables("HOME") = home
        start.EnvironmentVariables("MONO_IOMAP") = "all"
        start.EnvironmentVariables("DISPLAY") = Display
        Program = New Process With {.StartInfo = start}
        AddHandler Program.OutputDataReceived, AddressOf Note
        AddHandler Program.ErrorDataReceived, AddressOf Note
        Program.Start()
        Program.BeginOutputReadLine()
        Program.BeginErrorReadLine()
    End Sub

    Private Sub Note(ByVal sender As Object, ByVal e As DataReceivedEventArgs)
        SyncLock Output
            Output.AppendLine(e.Data)
        End SyncLock
    End Sub

    Private Function Xdo(ByVal arguments As String) As String
        Dim start As New ProcessStartInfo("xdotool", arguments) With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True}
        start.EnvironmentVariables("DISPLAY") = Display
        Using xdotool As Process = Process.Start(start)
            Dim result As String = xdotool.StandardOutput.ReadToEnd()
            xdotool.WaitForExit()
            Return result.Trim()
        End Using
    End Function

    ''' <summary>The first shown window whose name matches the pattern, once it is there.</summary>
    Public Function Window(ByVal pattern As String, Optional ByVal seconds As Integer = 30) As String
        Dim until As Date = Now.AddSeconds(seconds)
        Do
            Dim found As String = Xdo("search --onlyvisible --name """ & pattern & """")
            If found <> "" Then
                Thread.Sleep(300)
                Return found.Split(ControlChars.Lf)(0)
            End If
            If Now > until OrElse Program.HasExited Then
                Throw New TimeoutException("No window '" & pattern & "'; shown: " & Xdo("search --onlyvisible --name . getwindowname %@").Replace(ControlChars.Lf, " | ") & "; program output: " & Output.ToString())
            End If
            Thread.Sleep(200)
        Loop
    End Function

    ''' <summary>Types the entries into the window's fields, from the one with the focus on, Tab between them.</summary>
    Public Sub TypeInto(ByVal windowId As String, ByVal ParamArray entries As String())
        Xdo("windowfocus " & windowId)
        Thread.Sleep(300)
        For i As Integer = 0 To entries.Length - 1
            If i > 0 Then Xdo("key Tab")
            Xdo("type --delay 20 """ & entries(i) & """")
        Next
    End Sub

    ''' <summary>Clicks the control (a button) whose name matches the pattern.</summary>
    Public Sub Click(ByVal pattern As String)
        Xdo("mousemove --window " & Window(pattern) & " 4 4 click 1")
    End Sub

    ''' <summary>Asks the window to close, as a window manager's close button does.</summary>
    Public Sub Close(ByVal windowId As String)
        Dim x As IntPtr = XOpenDisplay(Display)
        Dim ev(191) As Byte
        BitConverter.GetBytes(33).CopyTo(ev, 0)
        BitConverter.GetBytes(Long.Parse(windowId)).CopyTo(ev, 32)
        BitConverter.GetBytes(XInternAtom(x, "WM_PROTOCOLS", False).ToInt64()).CopyTo(ev, 40)
        BitConverter.GetBytes(32).CopyTo(ev, 48)
        BitConverter.GetBytes(XInternAtom(x, "WM_DELETE_WINDOW", False).ToInt64()).CopyTo(ev, 56)
        XSendEvent(x, New IntPtr(Long.Parse(windowId)), False, IntPtr.Zero, ev)
        XCloseDisplay(x)
    End Sub

    ''' <summary>A new user's first start: client password set up, zero-knowledge notice agreed, free version taken, workspace set-up cancelled.</summary>
    Public Sub FirstStart(ByVal user As String, ByVal password As String)
        TypeInto(Window("Setup a username"), user, password, password)
        Click("^OK$")
        Click("^Yes$")
        Click("^Continue$")
        Click("^Cancel$")
        Window(MainWindow)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not Program.HasExited Then Program.Kill()
        Program.WaitForExit()
        If Not Screen.HasExited Then Screen.Kill()
        Screen.WaitForExit()
    End Sub

    <DllImport("libX11.so.6")>
    Private Shared Function XOpenDisplay(ByVal name As String) As IntPtr
    End Function

    <DllImport("libX11.so.6")>
    Private Shared Function XInternAtom(ByVal display As IntPtr, ByVal name As String, ByVal onlyIfExists As Boolean) As IntPtr
    End Function

    <DllImport("libX11.so.6")>
    Private Shared Function XSendEvent(ByVal display As IntPtr, ByVal window As IntPtr, ByVal propagate As Boolean, ByVal mask As IntPtr, ByVal ev As Byte()) As Integer
    End Function

    <DllImport("libX11.so.6")>
    Private Shared Function XCloseDisplay(ByVal display As IntPtr) As Integer
    End Function
End Class
