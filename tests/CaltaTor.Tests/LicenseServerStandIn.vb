Imports System.Net.Sockets
Imports System.Threading

''' <summary>
''' Starts the licence-server stand-in (stubs/LicenseServer, built with the tests) when nothing
''' listens on 127.0.0.1:4711 yet, e.g. when tests/servers/start has not run, and stops it for the
''' tests that need no server at all.
''' </summary>
Public Module LicenseServerStandIn
    Public Const StateFolder As String = "/tmp/caltator-servers/license"
    Public ReadOnly UploadFolder As String = Path.Combine(StateFolder, "upload")

    Public Function Listening() As Boolean
        Try
            Using c As New TcpClient("127.0.0.1", 4711)
                Return True
            End Using
        Catch ex As SocketException
            Return False
        End Try
    End Function

    Public Sub EnsureRunning()
        If Listening() Then Return
        Dim exe = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "..", "stubs", "LicenseServer", "bin", "Debug", "net48", "LicenseServer.exe"))
        Directory.CreateDirectory(StateFolder)
        Process.Start(New ProcessStartInfo("/bin/sh", "-c ""exec mono '" & exe & "' " & StateFolder & " >> " & StateFolder & ".log 2>&1""") With {.UseShellExecute = False})
        For i = 1 To 100
            If Listening() Then Return
            Thread.Sleep(100)
        Next
        Throw New InvalidOperationException("The licence-server stand-in did not start: " & exe)
    End Sub

    ''' <summary>Runs the action while no server listens on the licence port, then starts it again.</summary>
    Public Sub WithoutServer(ByVal action As Action)
        If Listening() Then
            Process.GetProcessById(CInt(File.ReadAllText(Path.Combine(StateFolder, "license-server.pid")))).Kill()
            Do While Listening()
                Thread.Sleep(100)
            Loop
        End If
        Try
            action()
        Finally
            EnsureRunning()
        End Try
    End Sub

    ''' <summary>Waits until the program's calling-home threads have stored a reply.</summary>
    Public Function WaitForSetting(ByVal name As String, ByVal accept As Func(Of String, Boolean)) As String
        Dim value As String = ""
        For i = 1 To 100
            value = CStr(CustomMySettings.Retrieve(name))
            If accept(value) Then Exit For
            Thread.Sleep(100)
        Next
        Return value
    End Function
End Module
