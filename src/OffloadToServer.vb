Imports System
Imports System.IO
Imports System.Net
Imports System.Security.Cryptography.X509Certificates
Imports System.Text
Imports System.Collections
Imports Microsoft.Win32
Imports System.Net.Security
Imports System.ComponentModel
Imports System.Net.Sockets

''' <summary>
''' Uploads local files one at a time to a web endpoint with a progress panel, then uploads an HTML
''' page linking them. It also runs an encrypted request/reply exchange with the license server over
''' a raw TCP socket. The shared fields carry state between the upload loop, the WebClient event
''' handlers and the UI thread.
''' </summary>
Public Class OffloadToServer

    ''' <summary>
    ''' Set to False before each upload and to True by NotifyUploadComplete. The wait loop in
    ''' UploadFileInBackgroundAndWaitUntilDone polls it, so uploads run strictly one after another.
    ''' </summary>
    Public Shared UploadFinished As Boolean
    ''' <summary>
    ''' Holds (CurrentFileNumber - 1) * 100 plus the current file's percentage, giving one progress
    ''' scale across all files.
    ''' </summary>
    Public Shared TotalPercentFinished As Integer
    ''' <summary>
    ''' Reset to False when OffloadToWeb starts and checked after each file finishes. When it is
    ''' True the loop stops, and that file gets no link or log entry.
    ''' </summary>
    Public Shared UploadCancel As Boolean
    Public Shared TotalNumberOfFiles As Integer
    Public Shared CurrentFileNumber As Integer
    Public Const MaxFilesUpload As Integer = 15

    ''' <summary>
    ''' Asks the server (action 10) for an upload directory and returns an empty string if none
    ''' comes back. Otherwise it uploads each path, builds and uploads a link page, and activates
    ''' the directory (action 20). It returns the link page URL, or an empty string if the page
    ''' could not be written.
    ''' </summary>
    Public Shared Function OffloadToWeb(PathFileList As ArrayList, ExpirationDate As Integer, uploadMemo As String) As String

        Dim FilenameWithoutPath As String
        Dim link As String
        Dim DirectoryString As String
        Dim LinkList As String

        DirectoryString = String.Empty
        link = String.Empty
        LinkList = String.Empty
        Dim myLinklist As New ArrayList

        DirectoryString = CallCaltaTorServer(10, DirectoryString, ExpirationDate, uploadMemo, String.Empty, String.Empty)

        myLinklist.Clear()

        If DirectoryString <> String.Empty Then
            Dim uriString As String = "https://license.vendor.example/up/upload3.aspx?cryptopath=" & DirectoryString
            ' This replaces the process-wide callback, so it applies to every later
            ' ServicePointManager-based HTTPS request, not only these uploads. The parameterless
            ' function is accepted through Visual Basic's relaxed delegate conversion.
            ServicePointManager.ServerCertificateValidationCallback = AddressOf AcceptAllCertifications

            TotalNumberOfFiles = PathFileList.Count
            TotalPercentFinished = 0
            CurrentFileNumber = 0

            UploadCancel = False

            Form_InformationPanel.Show()

            ' Counts down the files remaining, for the panel text.
            Dim ActualNumberOfFiles As Integer = TotalNumberOfFiles
            For Each PathFileEntry In PathFileList
                ' Incremented before the upload starts, so UpdateProgress offsets file n by (n -
                ' 1) * 100.
                CurrentFileNumber += 1
                FilenameWithoutPath = Path.GetFileName(CStr(PathFileEntry))
                Code_Base.InformationPanelUpdate("Offloading " & CStr(TotalNumberOfFiles) & " File(s) to www.vendor.example", False, False, FilenameWithoutPath, "uploading ...", ActualNumberOfFiles, TotalNumberOfFiles, TotalNumberOfFiles * 100, False, "", False, True, True)
                ' Must be reset before each upload. Otherwise the wait loop would see the True
                ' left by the previous file and return at once.
                UploadFinished = False
                UploadFileInBackgroundAndWaitUntilDone(uriString, CStr(PathFileEntry))
                ActualNumberOfFiles -= 1
                If UploadCancel = True Then Exit For
                Dim FileNameOfEntry As String = Path.GetFileName(CStr(PathFileEntry))
                link = "https://license.vendor.example/up/download.aspx?file=" & DirectoryString & "/" & FileNameOfEntry
                LinkList = LinkList & vbCrLf & link
                myLinklist.Add(link)
                Code_Logfiles.LogFileAddEntry_main("File offloaded to web", 1, FilenameWithoutPath, CStr(Workspace.Workspace_Current_Index))
            Next

            ' LinkList is replaced here by the link page URL, which is what the function returns.
            LinkList = GenerateHTMLLinkListandUploadIt(myLinklist, uriString, DirectoryString)

            ' Activation runs after the link page upload, including when the loop stopped early on
            ' cancel.
            CallCaltaTorServer(20, DirectoryString, -1, String.Empty, String.Empty, String.Empty)

            Form_InformationPanel.Close()

        End If

        Return LinkList

    End Function

    Public Shared Function AcceptAllCertifications() As Boolean
        Return True
    End Function


    ''' <summary>
    ''' Writes a branded HTML page listing each URL as a link to a temp file, uploads it to the same
    ''' endpoint and deletes it. It returns the page's download URL, or an empty string when the
    ''' write fails.
    ''' </summary>
    Public Shared Function GenerateHTMLLinkListandUploadIt(URLList As ArrayList, uriString As String, UploadPath As String) As String

        Dim HTMLstring As String
        Dim HTMLtempDirectory As String
        Dim tempFilename As String
        Dim tempFilenamePath As String
        Dim ErrorString As String
        Dim FACErrorString As String

        GenerateHTMLLinkListandUploadIt = String.Empty
        HTMLstring = String.Empty
        FACErrorString = Nothing

        HTMLstring = HTMLstring & "<body link=""#6E6E6E"""
        HTMLstring = HTMLstring & "<head>"
        HTMLstring = HTMLstring & "<meta charset=""UTF-8"">"
        HTMLstring = HTMLstring & "</head>"
        HTMLstring = HTMLstring & "<p>  <font face= ""Arial,Avalon"" color:#6E6E6E size=""2""   > "
        HTMLstring = HTMLstring & "<a href=""http://www.vendor.example"" target=""_blank"">"
        HTMLstring = HTMLstring & "<img src=""http://www.vendor-de.example/themes/default/img/logo_261x64.png"" border=""0"" > </a>"
        HTMLstring = HTMLstring & "<a href=""http://www.vendor.example"" target=""_blank"">"
        HTMLstring = HTMLstring & "<img src=""http://www.vendor-de.example/themes/default/img/claim.png"" border=""0"" > </a>"
        HTMLstring = HTMLstring & "<br><br><br>"

        For Each urlEntry In URLList
            ' Path.GetFileName takes the text after the last slash. For a link ending in
            ' "file=D/report.pdf" the link text is "report.pdf".
            HTMLstring = HTMLstring & "<a href=""" & urlEntry & """ target="" _blank"">" & Path.GetFileName(CStr(urlEntry)) & "</a>"
            HTMLstring = HTMLstring & "<br>"
        Next

        HTMLstring = HTMLstring & "<br><br><br>"
        HTMLstring = HTMLstring & "<a href=""http://www.vendor.example"" target="" _blank"">Thank you for using CaltaTor(R)</a><br>"
        HTMLstring = HTMLstring & "<a href=""http://www.vendor-de.example"" target="" _blank"">Vielen Dank f&#252;r die Nutzung von CaltaTor(R)</a><br>"
        HTMLstring = HTMLstring & "</font></p></body>"

        HTMLtempDirectory = GlobalVariables.CaltaTorLocalTempWorkingDirectory
        ErrorString = String.Empty
        ' Picks a random file name based on "linklist.html" in the temp working directory. The
        ' same name forms the returned URL.
        tempFilename = Code_FileOperations.RandomFileNameFunctionCount("linklist.html", ErrorString, HTMLtempDirectory)
        If ErrorString <> String.Empty Then tempFilename = ErrorString

        tempFilenamePath = Path.Combine(HTMLtempDirectory, tempFilename)

        ' Upload and URL happen only when the write through FAC for the current workspace
        ' succeeds.
        If FAC.FileAccessController_TextFileWrite(tempFilenamePath, HTMLstring, Workspace.Workspace_Current_Index, FACErrorString) Then

            UploadFinished = False
            UploadFileInBackgroundAndWaitUntilDone(uriString, tempFilenamePath)
            GenerateHTMLLinkListandUploadIt = "https://license.vendor.example/up/linklist.aspx?file=" & UploadPath & "/" & tempFilename

        End If

        ' The temp file is removed whether or not the write succeeded. Any upload has already
        ' finished, because UploadFileInBackgroundAndWaitUntilDone blocks until completion.
        Code_FileOperations.FileNuke(tempFilenamePath, 2)

    End Function

    ''' <summary>
    ''' Blocks the caller until the completion handler sets UploadFinished, while DoEvents keeps the
    ''' UI message loop running. Each call uses a new WebClient.
    ''' </summary>
    Public Shared Sub UploadFileInBackgroundAndWaitUntilDone(UploadAddress As String, localfileName As String)

        Dim client1 As WebClient = New WebClient()
        Dim myUri As Uri = New Uri(UploadAddress)

        AddHandler client1.UploadProgressChanged, New UploadProgressChangedEventHandler(AddressOf WebClient_UploadProgressChanged)
        AddHandler client1.UploadFileCompleted, New UploadFileCompletedEventHandler(AddressOf WebClient_UploadFileCompleted)

        ' UploadFileCompleted is raised on success, error and cancellation alike, so the wait
        ' below ends in every case.
        client1.UploadFileAsync(myUri, "POST", localfileName)

        ' Busy-waits with no timeout. It ends only when NotifyUploadComplete runs.
        While UploadFinished = False
            Application.DoEvents()
        End While

    End Sub

    Public Shared Sub WebClient_UploadProgressChanged(sender As Object, e As UploadProgressChangedEventArgs)
        UpdateProgress(e.ProgressPercentage)
    End Sub

    Public Shared Sub WebClient_UploadFileCompleted(sender As Object, e As UploadFileCompletedEventArgs)

        Dim SenderHelp As Net.WebClient = DirectCast(sender, WebClient)

        ' The handlers are detached from the finished client so that it no longer references the
        ' shared handlers.
        RemoveHandler SenderHelp.UploadProgressChanged, AddressOf WebClient_UploadProgressChanged
        RemoveHandler SenderHelp.UploadFileCompleted, AddressOf WebClient_UploadFileCompleted
        NotifyUploadComplete()

    End Sub

    Public Shared Sub UpdateProgress(ByVal progressPercentage As Integer)
        ' When called off the panel's thread, it re-enters itself on that thread through Invoke,
        ' because the progress bar may only be touched there.
        If Form_InformationPanel.InvokeRequired Then
            Form_InformationPanel.Invoke(New Action(Of Integer)(AddressOf UpdateProgress), New Object() {progressPercentage})
            Return
        End If

        ' For file 3 at 40 percent the total is (3 - 1) * 100 + 40 = 240. Values above the bar's
        ' Maximum are skipped, because assigning them to Value would throw
        ' ArgumentOutOfRangeException.
        TotalPercentFinished = ((CurrentFileNumber - 1) * 100 + progressPercentage)
        If TotalPercentFinished <= Form_InformationPanel.InfoPanel_ProgressBar.Maximum Then Form_InformationPanel.InfoPanel_ProgressBar.Value = TotalPercentFinished
        Return

    End Sub

    Public Shared Sub NotifyUploadComplete()
        If Form_InformationPanel.InvokeRequired Then
            ' Runs the flag assignment on the panel's thread, the same thread on which the wait
            ' loop polls it.
            Form_InformationPanel.Invoke(New Action(AddressOf NotifyUploadComplete))
            Return
        Else
            UploadFinished = True
            Return
        End If
    End Sub

    ''' <summary>
    ''' Opens a TCP session and runs a Diffie-Hellman style exchange to agree on an AES key. It then
    ''' sends one request chosen by ActionNumber (10, 20 or 80), says "quit" and closes. It returns
    ''' the decrypted reply, or an empty string on failure.
    ''' </summary>
    Public Shared Function CallCaltaTorServer(ActionNumber As Integer, UploadPathToActivate As String, ExpirationDateinH As Integer, ShortUploadMemo As String, StorageLicense As String, short_workspace_id As String) As String

        ' Base and modulus of the key exchange; the server must use the same pair.
        Dim TupeloPrime As Long = 16769023                          'these are the chosen prime numbers
        Dim TupeloModulo As Long = 1073676287
        Dim LenaSecretKey As Long
        Dim LenaPublicKey As Long
        Dim LenaPublicKeyString As String = ""
        Dim DemoString As String
        Dim stringreaded As String
        Dim ReturnValue As String
        Dim timestamp As DateTime
        Dim PlainString As String = String.Empty
        Dim length As Integer
        Dim HashVersion As Integer
        Dim command As String
        Dim trans_secret_random_number As Long
        Dim trans_decrypt_string As String
        Dim trans_hashstring As String
        Dim trans_encrypt_string As String
        Dim trans_PublicDemoSecretKey As Long
        Dim stream As System.Net.Sockets.NetworkStream
        Dim ztempstring As String = String.Empty
        Dim returnStringOfURI As String
        Dim ZorroombucethQuinientsetztenAustriaAmJodokusplatzt As String
        ZorroombucethQuinientsetztenAustriaAmJodokusplatzt = String.Empty
        timestamp = New Date
        returnStringOfURI = String.Empty
        Dim Client As New TcpClient
        stream = Nothing
        Dim server As String = "license.vendor.example"
        Dim port As Integer = 4711
        Dim username = UserLocalData.Username

        ' Loads the license key from settings only when it is still empty, so the requests below
        ' carry it.
        If LicenseIdentification.LicenseKey.Length = 0 Then LicenseIdentification.LicenseKey = CustomMySettings.Retrieve("LicenseKey").ToString

        Try
            ' A failed connection returns before the cursor is changed.
            If Server_Open(Client, stream, server, port) = False Then Return (String.Empty)

        Catch ex As Exception
            Return (String.Empty)
        End Try

        Form_CaltaTor.Cursor = Cursors.WaitCursor

        ' Ticks are reduced modulo Int32.MaxValue so that CInt fits, and one is added for the
        ' Random seed.
        HashVersion = CInt(Date.Now.Ticks Mod 2147483647)
        Dim rand As New Random(HashVersion + 1)
        ' Random.Next excludes its upper bound, so the secret lies in 1 to 1073676284.
        LenaSecretKey = rand.Next(1, 1073676285)           'create LenaSecretKey

        ' Public value = base ^ secret mod modulus, sent as "key=<decimal>".
        LenaPublicKey = Code_CryptoDiffiHellmannKeyExchange.Modular_Pow(TupeloPrime, LenaSecretKey, TupeloModulo)
        LenaPublicKeyString = LenaPublicKey.ToString
        DemoString = "key=" & LenaPublicKeyString
        ' The reply is the server's public value as decimal text. An empty reply leaves the result
        ' empty, but the quit and close below still run.
        trans_encrypt_string = Server_Connect_(Client, stream, DemoString)

        If trans_encrypt_string = String.Empty Then
            ReturnValue = String.Empty
        Else
            trans_PublicDemoSecretKey = Convert.ToInt64(trans_encrypt_string)
            ' Raising the server's public value to our secret gives the same number the server
            ' gets from its own secret and our public value. Its hash becomes the AES key for this
            ' session only.
            trans_secret_random_number = Code_CryptoDiffiHellmannKeyExchange.Modular_Pow(trans_PublicDemoSecretKey, LenaSecretKey, TupeloModulo)
            trans_hashstring = Code_Password.Filename_GenerateHash(trans_secret_random_number.ToString)

            Select Case ActionNumber
                Case 10
                    command = "GetUploadDirectory"

                    ' The request payload is name@value pairs joined with "&", which is encrypted
                    ' below.
                    trans_decrypt_string = "ip@" & Code_UserHandling.GetIPv4Address()
                    trans_decrypt_string = trans_decrypt_string & "&pcId@" & UserLocalData.ThisComputerMACCPU
                    trans_decrypt_string = trans_decrypt_string & "&licenseKey@" & LicenseIdentification.LicenseKey
                    trans_decrypt_string = trans_decrypt_string & "&action@" & command
                    trans_decrypt_string = trans_decrypt_string & "&version@14.10.2803"
                    trans_decrypt_string = trans_decrypt_string & "&timeOfDay@" & TimeToUnix(Now)
                    trans_decrypt_string = trans_decrypt_string & "&expirationdateinh@" & CStr(ExpirationDateinH)
                    trans_decrypt_string = trans_decrypt_string & "&uploadmemo@" & ShortUploadMemo

                    DemoString = trans_decrypt_string
                    trans_encrypt_string = Code_FileOperations_ZIPSplitMerge.EncryptAES(DemoString, trans_hashstring)
                    DemoString = "message=" & trans_encrypt_string

                    ' Two round trips. The encrypted message goes first, and its reply is kept in
                    ' returnStringOfURI. A plain "GetUploadDirectory" follows, and its decrypted
                    ' reply is the directory string returned.
                    stringreaded = Server_Connect_(Client, stream, DemoString)
                    returnStringOfURI = stringreaded

                    DemoString = "GetUploadDirectory"
                    stringreaded = Server_Connect_(Client, stream, DemoString)

                    ReturnValue = Code_FileOperations_ZIPSplitMerge.DecryptAES(stringreaded, trans_hashstring)
                    ztempstring = ReturnValue
                    ZorroombucethQuinientsetztenAustriaAmJodokusplatzt = ztempstring

                Case 20

                    ' Encrypts the directory string that action 10 returned, to activate it for
                    ' download.
                    trans_encrypt_string = Code_FileOperations_ZIPSplitMerge.EncryptAES(UploadPathToActivate, trans_hashstring)
                    DemoString = "ActivateForDownload=" & trans_encrypt_string
                    stringreaded = Server_Connect_(Client, stream, DemoString)

                    ReturnValue = Code_FileOperations_ZIPSplitMerge.DecryptAES(stringreaded, trans_hashstring)
                    stringreaded = ReturnValue
                    ZorroombucethQuinientsetztenAustriaAmJodokusplatzt = stringreaded

                Case 80
                    command = "GetStorageserver"

                    trans_decrypt_string = "ip@" & Code_UserHandling.GetIPv4Address()
                    trans_decrypt_string = trans_decrypt_string & "&pcId@" & UserLocalData.ThisComputerMACCPU
                    trans_decrypt_string = trans_decrypt_string & "&licenseKey@" & LicenseIdentification.LicenseKey
                    trans_decrypt_string = trans_decrypt_string & "&action@" & command
                    trans_decrypt_string = trans_decrypt_string & "&workspaceid@" & short_workspace_id
                    trans_decrypt_string = trans_decrypt_string & "&version@14.10.2803"
                    trans_decrypt_string = trans_decrypt_string & "&licenseKeyCaltaTorStorage@" & StorageLicense

                    DemoString = trans_decrypt_string
                    trans_encrypt_string = Code_FileOperations_ZIPSplitMerge.EncryptAES(DemoString, trans_hashstring)
                    DemoString = "GetStorageserver=" & trans_encrypt_string
                    stringreaded = Server_Connect_(Client, stream, DemoString)
                    ' The decrypted reply is what this action returns.
                    ReturnValue = Code_FileOperations_ZIPSplitMerge.DecryptAES(stringreaded, trans_hashstring)
                    length = stringreaded.Length
                    ZorroombucethQuinientsetztenAustriaAmJodokusplatzt = ReturnValue

                Case Else

                    Return (String.Empty)

            End Select
        End If

        ' "quit" ends the server session before the socket is closed. Its reply is ignored.
        stringreaded = Server_Connect_(Client, stream, "quit")
        Server_Close(Client, stream)
        Form_CaltaTor.Cursor = Cursors.Arrow

        Return ZorroombucethQuinientsetztenAustriaAmJodokusplatzt

    End Function

    ''' <summary>
    ''' Replaces the caller's client and stream through ByRef. Any connection failure returns False.
    ''' </summary>
    Public Shared Function Server_Open(ByRef client As System.Net.Sockets.TcpClient, ByRef stream As System.Net.Sockets.NetworkStream, ByVal server As String, ByVal port As Integer) As Boolean

        Try
            client = New TcpClient(server, port)
            stream = client.GetStream()
        Catch ex As Exception
            Return False
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Closes the stream, then the client. Any exception, such as a stream that is Nothing, returns
    ''' False.
    ''' </summary>
    Public Shared Function Server_Close(ByRef Client As TcpClient, ByRef stream As System.Net.Sockets.NetworkStream) As Boolean

        Try
            stream.Close()
            Client.Close()
        Catch ex As Exception
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Sends the message as ASCII, so non-ASCII characters become "?". It then does one Read into a
    ''' 1025-byte buffer, since ReDim's upper bound is 1024. A longer reply, or one that arrives in
    ''' pieces, is cut to what that single read returns. Every exception leaves the result empty.
    ''' </summary>
    Public Shared Function Server_Connect_(ByVal Client As TcpClient, ByVal stream As System.Net.Sockets.NetworkStream, ByVal message As String) As String
        Dim bytesRead As Int32
        Dim ages As Integer
        Dim returnstring As String = String.Empty

        Try
            Dim data As Byte() = System.Text.Encoding.ASCII.GetBytes(message)
            stream.Write(data, 0, data.Length)
            ReDim data(1024)
            bytesRead = stream.Read(data, 0, data.Length)
            returnstring = System.Text.Encoding.ASCII.GetString(data, 0, bytesRead)
        Catch e As ArgumentNullException
            Console.WriteLine("ArgumentNullException: {0}", e)
            Return (String.Empty)
        Catch e As SocketException
            Console.WriteLine("SocketException: {0}", e)
            Return (String.Empty)
        Catch ex As Exception
            ages = 1
        End Try

        Return returnstring

    End Function

    ''' <summary>
    ''' Returns the seconds from the code's epoch literal to the given local time, one hour less
    ''' when that time falls in daylight saving time. A time one minute after the literal outside
    ''' daylight saving gives "60".
    ''' </summary>
    Public Shared Function TimeToUnix(ByVal dteDate As DateTime) As String
        Dim strReturn As String

        If dteDate.IsDaylightSavingTime Then
            dteDate = DateAdd(DateInterval.Hour, -1, dteDate)
        End If

        strReturn = CStr(DateDiff(DateInterval.Second, #1/1/1970#, dteDate))
        Return strReturn
    End Function

End Class
