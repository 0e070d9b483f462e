' A stand-in for the vendor's licence / storage / upload server (license.vendor.example), which
' can't be had. Written for CaltaTor's tests and tries; it listens on 127.0.0.1 only.
'   Port 4711, the raw TCP messages of src/LicenseHandling.vb (CallingHome) and
'   src/OffloadToServer.vb (CallCaltaTorServer), one reply per message, no terminators:
'     key=<g^x mod p>            -> g^y mod p; the session key is the code's: first 16 characters of
'                                   the hex SHA-512 of the UTF-32 shared value, AES-128-CBC, UTF-16 text
'     message=<AES(a@b&c@d...)>  -> every licence question is refused: "0|0|14.10.2803"
'                                   (code|days|version); action GetUploadDirectory makes an upload
'                                   folder and keeps its lifetime and title
'     GetUploadDirectory         -> AES(<folder>)
'     ActivateForDownload=<AES(folder)> -> AES("1"), the folder's files may be downloaded
'     GetStorageserver=<AES(...)> -> AES("-1"): no storage licence is valid
'     quit                       -> the connection is closed
'   Port 443, HTTPS with a self-signed certificate made by openssl at first start:
'     POST /up/upload3.aspx?cryptopath=<folder>  multipart/form-data as WebClient.UploadFile sends it;
'                                                the file is stored in that upload folder
'     GET /up/download.aspx?file=<folder>/<name>, /up/linklist.aspx?file=<folder>/<name>
'                                                the file, once activated and within its lifetime
' Usage: mono LicenseServer.exe [state folder]  (default /tmp/caltator-servers/license; the upload
' folders are in <state>/upload, each with <folder>.upload holding its lifetime, title, activation).

Imports System.IO
Imports System.Net
Imports System.Net.Security
Imports System.Net.Sockets
Imports System.Security.Authentication
Imports System.Security.Cryptography
Imports System.Security.Cryptography.X509Certificates
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Threading

''' <summary>
''' Main opens both loopback listeners and serves HTTPS from a background thread while the main
''' thread serves the licence port; Accept gives each connection its own background thread, logs
''' what the handler throws and always closes the client. A licence connection keeps its session key
''' and upload folder in locals, so its key message must come before any encrypted one, and a bare
''' GetUploadDirectory reuses the folder made earlier. The shared Random is locked at both uses.
''' Upload folders exist only on disk, which is how the HTTPS side finds what the licence side
''' created.
''' </summary>
Module LicenseServer
    Const G As Long = 16769023
    Const P As Long = 1073676287
    Const AesIV As String = "!QAZ2WSX#EDC4RFV"
    Const Refusal As String = "0|0|14.10.2803"

    Private StateDir As String
    Private UploadRoot As String
    Private ReadOnly Rng As New Random()
    Private ReadOnly Latin1 As Encoding = Encoding.GetEncoding(28591)

    Sub Main(args As String())
        StateDir = If(args.Length > 0, args(0), "/tmp/caltator-servers/license")
        UploadRoot = Path.Combine(StateDir, "upload")
        Directory.CreateDirectory(UploadRoot)
        Dim licence As New TcpListener(IPAddress.Loopback, 4711)
        licence.Start()
        Dim web As New TcpListener(IPAddress.Loopback, 443)
        web.Start()
        Dim cert = Certificate()
        File.WriteAllText(Path.Combine(StateDir, "license-server.pid"), CStr(Process.GetCurrentProcess().Id))
        Log("listening on 127.0.0.1:4711 and 127.0.0.1:443, upload folders in " & UploadRoot)
        Dim https As New Thread(Sub() Accept(web, Sub(c) ServeHttps(c, cert))) With {.IsBackground = True}
        https.Start()
        Accept(licence, AddressOf ServeLicence)
    End Sub

    Sub Accept(listener As TcpListener, serve As Action(Of TcpClient))
        Do
            Dim client = listener.AcceptTcpClient()
            Dim t As New Thread(Sub()
                                    Try
                                        serve(client)
                                    Catch ex As Exception
                                        Log("connection ended: " & ex.Message)
                                    Finally
                                        client.Close()
                                    End Try
                                End Sub) With {.IsBackground = True}
            t.Start()
        Loop
    End Sub

    Sub Log(text As String)
        Console.WriteLine(Date.Now.ToString("HH:mm:ss.fff") & " " & text)
    End Sub

#Region "Licence, storage and upload folder messages (port 4711)"
    Sub ServeLicence(client As TcpClient)
        Dim stream = client.GetStream()
        Dim key As String = Nothing
        Dim folder As String = Nothing
        Do
            Dim text = ReadMessage(stream)
            Dim eq = text.IndexOf("="c)
            Dim name = If(eq < 0, text, text.Substring(0, eq))
            Dim value = If(eq < 0, "", text.Substring(eq + 1))
            Dim reply As String
            Select Case name
                Case "key"
                    Dim y As Long
                    SyncLock Rng
                        y = Rng.Next(1, CInt(P - 1))
                    End SyncLock
                    key = Hash(ModPow(CLng(value), y).ToString()).Substring(0, 16)
                    reply = ModPow(G, y).ToString()
                Case "message"
                    Dim fields = ReadFields(Decrypt(value, key))
                    Log("message, action " & Field(fields, "action"))
                    If Field(fields, "action") = "GetUploadDirectory" Then
                        folder = NewUploadFolder(Field(fields, "expirationdateinh"), Field(fields, "uploadmemo"))
                        reply = Encrypt(folder, key)
                    Else
                        reply = Refusal
                    End If
                Case "GetUploadDirectory"
                    If folder Is Nothing Then folder = NewUploadFolder("", "")
                    reply = Encrypt(folder, key)
                Case "ActivateForDownload"
                    Dim activated = Activate(Decrypt(value, key))
                    Log("activate for download: " & activated)
                    reply = Encrypt(If(activated, "1", "-1"), key)
                Case "GetStorageserver"
                    Log("storage licence, refused")
                    reply = Encrypt("-1", key)
                Case Else
                    ' quit, a closed connection or anything unknown
                    Exit Do
            End Select
            Dim data = Encoding.ASCII.GetBytes(reply)
            stream.Write(data, 0, data.Length)
        Loop
    End Sub

    ''' <summary>One message of the client's, sent with one write and no terminator: a Base64 value is whole when its length is a multiple of 4.</summary>
    Function ReadMessage(stream As NetworkStream) As String
        Dim buffer(65535) As Byte
        Dim text As New StringBuilder
        Do
            Dim n = stream.Read(buffer, 0, buffer.Length)
            If n = 0 Then Return text.ToString()
            text.Append(Encoding.ASCII.GetString(buffer, 0, n))
            Dim s = text.ToString()
            Dim eq = s.IndexOf("="c)
            If eq < 0 OrElse s.StartsWith("key=") OrElse (s.Length - eq - 1) Mod 4 = 0 Then Return s
        Loop
    End Function

    Function ModPow(a As Long, b As Long) As Long
        Dim c As Long = 1
        a = a Mod P
        Do While b > 0
            If (b And 1) = 1 Then c = (c * a) Mod P
            b >>= 1
            a = (a * a) Mod P
        Loop
        Return c
    End Function

    Function Hash(text As String) As String
        Using sha As SHA512 = SHA512.Create()
            Return BitConverter.ToString(sha.ComputeHash(Encoding.UTF32.GetBytes(text))).Replace("-", "")
        End Using
    End Function

    Function Cipher(key As String) As Aes
        Dim aes As Aes = Aes.Create()
        aes.Mode = CipherMode.CBC
        aes.Padding = PaddingMode.PKCS7
        aes.Key = Encoding.UTF8.GetBytes(key)
        aes.IV = Encoding.UTF8.GetBytes(AesIV)
        Return aes
    End Function

    Function Encrypt(text As String, key As String) As String
        Using aes = Cipher(key), enc = aes.CreateEncryptor()
            Dim data = Encoding.Unicode.GetBytes(text)
            Return Convert.ToBase64String(enc.TransformFinalBlock(data, 0, data.Length))
        End Using
    End Function

    Function Decrypt(base64 As String, key As String) As String
        Using aes = Cipher(key), dec = aes.CreateDecryptor()
            Dim data = Convert.FromBase64String(base64)
            Return Encoding.Unicode.GetString(dec.TransformFinalBlock(data, 0, data.Length))
        End Using
    End Function

    ''' <summary>"name@value&amp;name@value" as the code writes its messages.</summary>
    Function ReadFields(text As String) As Dictionary(Of String, String)
        Dim fields As New Dictionary(Of String, String)
        For Each pair In text.Split("&"c)
            Dim at = pair.IndexOf("@"c)
            If at > 0 Then fields(pair.Substring(0, at)) = pair.Substring(at + 1)
        Next
        Return fields
    End Function

    Function Field(fields As Dictionary(Of String, String), name As String) As String
        Dim value As String = Nothing
        Return If(fields.TryGetValue(name, value), value, "")
    End Function
#End Region

#Region "Upload folders"
    Function NewUploadFolder(hours As String, title As String) As String
        Dim name As New StringBuilder
        SyncLock Rng
            For i = 1 To 16
                name.Append("abcdefghijklmnopqrstuvwxyz0123456789"(Rng.Next(36)))
            Next
        End SyncLock
        Directory.CreateDirectory(Path.Combine(UploadRoot, name.ToString()))
        File.WriteAllLines(InfoFile(name.ToString()), {"created@" & Date.UtcNow.ToString("o"), "expirationdateinh@" & hours, "uploadmemo@" & title})
        Log("upload folder " & name.ToString() & " for " & hours & " h: " & title)
        Return name.ToString()
    End Function

    Function InfoFile(folder As String) As String
        Return Path.Combine(UploadRoot, folder & ".upload")
    End Function

    Function IsName(name As String) As Boolean
        Return Not String.IsNullOrEmpty(name) AndAlso name.IndexOfAny({"/"c, "\"c}) < 0 AndAlso name <> "." AndAlso name <> ".."
    End Function

    Function IsFolder(folder As String) As Boolean
        Return IsName(folder) AndAlso File.Exists(InfoFile(folder))
    End Function

    Function Activate(folder As String) As Boolean
        If Not IsFolder(folder) Then Return False
        File.AppendAllText(InfoFile(folder), "activated@" & Date.UtcNow.ToString("o") & vbLf)
        Return True
    End Function

    ''' <summary>The stored file <folder>/<name>, if its folder is activated and its lifetime not over.</summary>
    Function Downloadable(file As String) As String
        Dim parts = file.Split("/"c)
        If parts.Length <> 2 OrElse Not IsFolder(parts(0)) OrElse Not IsName(parts(1)) Then Return Nothing
        Dim info As New Dictionary(Of String, String)
        For Each line In IO.File.ReadAllLines(InfoFile(parts(0)))
            info(line.Substring(0, line.IndexOf("@"c))) = line.Substring(line.IndexOf("@"c) + 1)
        Next
        Dim hours As Integer
        If Not info.ContainsKey("activated") Then Return Nothing
        If Integer.TryParse(Field(info, "expirationdateinh"), hours) AndAlso Date.Parse(info("created")).AddHours(hours) < Date.Now Then Return Nothing
        Dim stored = Path.Combine(UploadRoot, parts(0), parts(1))
        Return If(IO.File.Exists(stored), stored, Nothing)
    End Function
#End Region

#Region "HTTPS (port 443)"
    Function Certificate() As X509Certificate2
        Dim pfx = Path.Combine(StateDir, "license-server.pfx")
        If Not File.Exists(pfx) Then
            Dim pem = Path.Combine(StateDir, "license-server")
            OpenSsl($"req -x509 -newkey rsa:2048 -nodes -keyout {pem}.key -out {pem}.crt -subj /CN=license.vendor.example -days 3650")
            ' Mono reads PKCS#12 files only with the older algorithms
            OpenSsl($"pkcs12 -export -in {pem}.crt -inkey {pem}.key -out {pfx} -passout pass:caltator -keypbe PBE-SHA1-3DES -certpbe PBE-SHA1-3DES -macalg sha1")
        End If
        Return New X509Certificate2(pfx, "caltator")
    End Function

    Sub OpenSsl(arguments As String)
        Using p = Process.Start(New ProcessStartInfo("openssl", arguments) With {.UseShellExecute = False, .RedirectStandardError = True})
            p.StandardError.ReadToEnd()
            p.WaitForExit()
            If p.ExitCode <> 0 Then Throw New Exception("openssl " & arguments & " failed")
        End Using
    End Sub

    Sub ServeHttps(client As TcpClient, cert As X509Certificate2)
        Using ssl As New SslStream(client.GetStream(), False)
            ssl.AuthenticateAsServer(cert, False, SslProtocols.Tls12, False)
            Dim lines = ReadHead(ssl).Split({vbCrLf}, StringSplitOptions.RemoveEmptyEntries)
            Dim request = lines(0).Split(" "c)
            Dim headers As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
            For Each line In lines.Skip(1)
                Dim colon = line.IndexOf(":"c)
                If colon > 0 Then headers(line.Substring(0, colon).Trim()) = line.Substring(colon + 1).Trim()
            Next
            If Field(headers, "Expect").ToLowerInvariant() = "100-continue" Then Send(ssl, Latin1.GetBytes("HTTP/1.1 100 Continue" & vbCrLf & vbCrLf))
            Dim length As Integer
            Integer.TryParse(Field(headers, "Content-Length"), length)
            Dim body(length - 1) As Byte
            Dim got = 0
            Do While got < length
                Dim n = ssl.Read(body, got, length - got)
                If n = 0 Then Exit Do
                got += n
            Loop
            Dim q = request(1).IndexOf("?"c)
            Dim query As New Dictionary(Of String, String)
            For Each pair In If(q < 0, "", request(1).Substring(q + 1)).Split("&"c)
                Dim eq = pair.IndexOf("="c)
                If eq > 0 Then query(pair.Substring(0, eq)) = Uri.UnescapeDataString(pair.Substring(eq + 1).Replace("+", " "))
            Next
            Dim target = request(0) & " " & If(q < 0, request(1), request(1).Substring(0, q)).ToLowerInvariant()
            Log(target & " " & String.Join("&", query.Select(Function(kv) kv.Key & "=" & kv.Value)))
            Select Case target
                Case "POST /up/upload3.aspx"
                    Dim stored = Upload(Field(query, "cryptopath"), Field(headers, "Content-Type"), body)
                    Respond(ssl, If(stored Is Nothing, "400 Bad Request", "200 OK"), "text/plain", Encoding.UTF8.GetBytes(If(stored, "not stored")))
                Case "GET /up/download.aspx", "GET /up/linklist.aspx"
                    Dim file = Downloadable(Field(query, "file"))
                    If file Is Nothing Then
                        Respond(ssl, "404 Not Found", "text/plain", Encoding.UTF8.GetBytes("no such file"))
                    Else
                        Respond(ssl, "200 OK", If(target.EndsWith("linklist.aspx"), "text/html; charset=utf-8", "application/octet-stream"), IO.File.ReadAllBytes(file))
                    End If
                Case Else
                    Respond(ssl, "404 Not Found", "text/plain", Encoding.UTF8.GetBytes("no such page"))
            End Select
        End Using
    End Sub

    Function ReadHead(ssl As SslStream) As String
        Dim head As New StringBuilder
        Do Until head.Length >= 4 AndAlso head.ToString(head.Length - 4, 4) = vbCrLf & vbCrLf
            Dim b = ssl.ReadByte()
            If b < 0 Then Exit Do
            head.Append(ChrW(b))
        Loop
        Return head.ToString()
    End Function

    ''' <summary>Stores the first file part of a multipart/form-data body in the upload folder; gives its name.</summary>
    Function Upload(folder As String, contentType As String, body As Byte()) As String
        Dim b = contentType.IndexOf("boundary=")
        If Not IsFolder(folder) OrElse b < 0 Then Return Nothing
        Dim boundary = "--" & contentType.Substring(b + 9).Trim(""""c)
        Dim text = Latin1.GetString(body)
        Dim start = text.IndexOf(boundary)
        Dim headEnd = If(start < 0, -1, text.IndexOf(vbCrLf & vbCrLf, start))
        If headEnd < 0 Then Return Nothing
        Dim m = Regex.Match(text.Substring(start, headEnd - start), "filename=""([^""]*)""")
        Dim name = Path.GetFileName(Encoding.UTF8.GetString(Latin1.GetBytes(m.Groups(1).Value)))
        Dim dataEnd = text.IndexOf(vbCrLf & boundary, headEnd + 4)
        If Not m.Success OrElse Not IsName(name) OrElse dataEnd < 0 Then Return Nothing
        Dim data(dataEnd - headEnd - 5) As Byte
        Array.Copy(body, headEnd + 4, data, 0, data.Length)
        File.WriteAllBytes(Path.Combine(UploadRoot, folder, name), data)
        Log("stored " & folder & "/" & name & ", " & data.Length & " bytes")
        Return name
    End Function

    Sub Respond(ssl As SslStream, status As String, contentType As String, body As Byte())
        Send(ssl, Latin1.GetBytes($"HTTP/1.1 {status}{vbCrLf}Content-Type: {contentType}{vbCrLf}Content-Length: {body.Length}{vbCrLf}Connection: close{vbCrLf}{vbCrLf}"))
        Send(ssl, body)
    End Sub

    Sub Send(ssl As SslStream, data As Byte())
        ssl.Write(data, 0, data.Length)
        ssl.Flush()
    End Sub
#End Region
End Module
