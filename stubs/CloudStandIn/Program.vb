' Stand-in for the cloud servers (Amazon S3, Google Drive v3, Microsoft Graph drive, their OAuth sign-in) over https, and an FTP server; all on loopback, stored on disk.
Imports System.Net
Imports System.Net.Security
Imports System.Net.Sockets
Imports System.Security.Cryptography
Imports System.Security.Cryptography.X509Certificates
Imports System.Text.RegularExpressions
Imports System.Threading

Public Class Reply
    Public Status As Integer = 200
    Public Body As Byte() = {}
    Public Headers As New Dictionary(Of String, String)
    Public Sub New(status As Integer, Optional body As String = "", Optional type As String = "application/json")
        Me.Status = status
        Me.Body = Encoding.UTF8.GetBytes(body)
        If body <> "" Then Headers("Content-Type") = type
    End Sub
End Class

Public Class Request
    Public Method, Host, Path As String
    Public Query As New Specialized.NameValueCollection
    Public Headers As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
    Public Body As Byte() = {}
    ''' <summary>True when the query names the key, with or without "=" ("?location").</summary>
    Public Function Has(key As String) As Boolean
        Return Query.AllKeys.Contains(key) OrElse (If(Query.GetValues(CStr(Nothing)), {})).Contains(key)
    End Function
    Public ReadOnly Property Text As String
        Get
            Return Encoding.UTF8.GetString(Body)
        End Get
    End Property
End Class

Public Module Program
    Private mCert As X509Certificate2
    Friend Data As String
    Friend ReadOnly Lock As New Object

    Function Main(args() As String) As Integer
        If args.Length < 2 Then
            Console.Error.WriteLine("usage: CloudStandIn.exe <certificate.pfx> <data folder> [address, default 127.0.0.2] [https port, default 443] [ftp port, default 2121]")
            Return 1
        End If
        Start(args(0), args(1), If(args.Length > 2, args(2), "127.0.0.2"), If(args.Length > 3, CInt(args(3)), 443), If(args.Length > 4, CInt(args(4)), 2121))
        Thread.Sleep(Timeout.Infinite)
        Return 0
    End Function

    ''' <summary>Starts the https and ftp listeners on background threads and returns.</summary>
    Public Sub Start(pfx As String, dataFolder As String, address As String, httpsPort As Integer, ftpPort As Integer)
        mCert = New X509Certificate2(pfx, "")
        Data = IO.Path.GetFullPath(dataFolder)
        Directory.CreateDirectory(Data)
        Drive.Load()
        Dim ip = IPAddress.Parse(address)
        Dim l As New TcpListener(ip, httpsPort)
        l.Start()
        Accept(l, AddressOf ServeHttps)
        Dim f As New TcpListener(ip, ftpPort)
        f.Start()
        Accept(f, AddressOf Ftp.Serve)
        Console.WriteLine("CloudStandIn: https://" & address & ":" & httpsPort & "/, ftp://" & address & ":" & ftpPort & "/, data in " & Data)
    End Sub

    Private Sub Accept(l As TcpListener, serve As Action(Of TcpClient))
        Dim t As New Thread(Sub()
                                Do
                                    Dim c = l.AcceptTcpClient()
                                    Dim w As New Thread(Sub() serve(c)) With {.IsBackground = True}
                                    w.Start()
                                Loop
                            End Sub) With {.IsBackground = True}
        t.Start()
    End Sub

    Private Sub ServeHttps(c As TcpClient)
        Try
            Using s As New SslStream(c.GetStream())
                s.AuthenticateAsServer(mCert, False, System.Security.Authentication.SslProtocols.Tls12, False)
                Do
                    Dim line = ReadLine(s)
                    If String.IsNullOrEmpty(line) Then Exit Do
                    Dim parts = line.Split(" "c)
                    Dim rq As New Request With {.Method = parts(0)}
                    Do
                        Dim h = ReadLine(s)
                        If String.IsNullOrEmpty(h) Then Exit Do
                        Dim i = h.IndexOf(":"c)
                        rq.Headers(h.Substring(0, i).Trim()) = h.Substring(i + 1).Trim()
                    Loop
                    If rq.Headers.ContainsKey("Expect") Then Write(s, "HTTP/1.1 100 Continue" & vbCrLf & vbCrLf, Nothing)
                    ' The body is read by Content-Length alone; chunked request bodies are not
                    ' decoded, as a real HTTP/1.1 server must do.
                    Dim body(If(rq.Headers.ContainsKey("Content-Length"), CInt(rq.Headers("Content-Length")), 0) - 1) As Byte
                    Dim n = 0
                    While n < body.Length
                        Dim r = s.Read(body, n, body.Length - n)
                        If r = 0 Then Exit Do
                        n += r
                    End While
                    rq.Body = body
                    rq.Host = If(rq.Headers.ContainsKey("Host"), rq.Headers("Host").Split(":"c)(0).ToLower(), "")
                    Dim q = parts(1).IndexOf("?"c)
                    rq.Path = Uri.UnescapeDataString(If(q < 0, parts(1), parts(1).Substring(0, q)))
                    If q >= 0 Then rq.Query = Web.HttpUtility.ParseQueryString(parts(1).Substring(q + 1))
                    Dim rp As Reply
                    Try
                        SyncLock Lock
                            rp = Route(rq)
                        End SyncLock
                    Catch ex As Exception
                        rp = New Reply(500, ex.Message, "text/plain")
                    End Try
                    Console.WriteLine(rq.Method & " " & rq.Host & parts(1) & " -> " & rp.Status)
                    ' The reason phrase is the enum name, such as NotFound for 404, rather than
                    ' the standard Not Found.
                    Dim head As New StringBuilder("HTTP/1.1 " & rp.Status & " " & CType(rp.Status, HttpStatusCode).ToString() & vbCrLf)
                    For Each h In rp.Headers
                        head.Append(h.Key & ": " & h.Value & vbCrLf)
                    Next
                    If Not rp.Headers.ContainsKey("Content-Length") Then head.Append("Content-Length: " & rp.Body.Length & vbCrLf)
                    Write(s, head.ToString() & vbCrLf, If(rq.Method = "HEAD", Nothing, rp.Body))
                Loop
            End Using
        Catch ex As Exception
            Console.WriteLine("connection: " & ex.Message)
        Finally
            c.Close()
        End Try
    End Sub

    Private Function Route(rq As Request) As Reply
        If rq.Host.EndsWith("amazonaws.com") Then Return S3.Handle(rq)
        If rq.Host = "accounts.google.com" OrElse rq.Path.EndsWith("/authorize") Then Return SignIn.Authorize(rq)
        If rq.Path.EndsWith("/token") Then Return SignIn.Token(rq)
        If rq.Path.StartsWith("/standin-") Then Return Graph.Public(rq)
        ' Any value after Bearer is accepted, even one Token never issued or one past its
        ' expires_in; the real services check the token.
        If Not rq.Headers.ContainsKey("Authorization") OrElse Not rq.Headers("Authorization").StartsWith("Bearer ") Then Return New Reply(401, "{""error"":{""code"":401,""message"":""Login Required""}}")
        If rq.Host = "www.googleapis.com" Then Return Drive.Handle(rq)
        If rq.Host = "graph.microsoft.com" Then Return Graph.Handle(rq)
        Return New Reply(404, "no such host here", "text/plain")
    End Function

    Friend Function ReadLine(s As IO.Stream) As String
        Dim m As New MemoryStream()
        Do
            Dim b = s.ReadByte()
            If b < 0 Then Return If(m.Length = 0, Nothing, Encoding.ASCII.GetString(m.ToArray()))
            If b = 10 Then Return Encoding.UTF8.GetString(m.ToArray()).TrimEnd(ChrW(13))
            m.WriteByte(CByte(b))
        Loop
    End Function

    Friend Sub Write(s As IO.Stream, head As String, body As Byte())
        Dim h = Encoding.ASCII.GetBytes(head)
        s.Write(h, 0, h.Length)
        If body IsNot Nothing Then s.Write(body, 0, body.Length)
        s.Flush()
    End Sub

    Friend Function NewId() As String
        Return Guid.NewGuid().ToString("N").Substring(0, 20)
    End Function

    Friend Function Iso(t As DateTime) As String
        Return t.ToUniversalTime().ToString("yyyy-MM-dd'T'HH:mm:ss.fff'Z'")
    End Function
End Module

''' <summary>Plain sign-in: the authorize endpoint sends the browser straight back with a code; the token endpoint hands out a token.</summary>
Friend Module SignIn
    Function Authorize(rq As Request) As Reply
        ' No sign-in page is shown and client_id, redirect_uri and scope are not checked, as a
        ' real authorization server would do.
        Dim r As New Reply(302)
        r.Headers("Location") = rq.Query("redirect_uri") & "?code=" & NewId() & "&state=" & Uri.EscapeDataString(If(rq.Query("state"), ""))
        Return r
    End Function
    Function Token(rq As Request) As Reply
        ' A new token is issued for any body: the code, grant type, client credentials and refresh
        ' token are not checked.
        Dim j As New JObject From {{"access_token", "standin-" & NewId()}, {"token_type", "Bearer"}, {"expires_in", 3600}, {"refresh_token", "standin-refresh-" & NewId()}, {"scope", If(Web.HttpUtility.ParseQueryString(rq.Text)("scope"), "")}}
        Return New Reply(200, j.ToString())
    End Function
End Module

''' <summary>Amazon S3: buckets are folders under data/s3, objects files named by their escaped key.</summary>
Friend Module S3
    Private Function Xml(status As Integer, body As String) As Reply
        Return New Reply(status, "<?xml version=""1.0"" encoding=""UTF-8""?>" & body, "application/xml")
    End Function
    Private Function Err(status As Integer, code As String) As Reply
        Return Xml(status, "<Error><Code>" & code & "</Code><Message>" & code & "</Message></Error>")
    End Function
    Private Function Esc(s As String) As String
        Return System.Security.SecurityElement.Escape(s)
    End Function
    Private Function ETag(f As String) As String
        Using m = MD5.Create()
            Return """" & BitConverter.ToString(m.ComputeHash(File.ReadAllBytes(f))).Replace("-", "").ToLower() & """"
        End Using
    End Function

    Function Handle(rq As Request) As Reply
        ' Only the start of the header is checked, not the Signature V4 signature, and presigned
        ' URLs without an Authorization header get 403, unlike S3.
        If Not rq.Headers.ContainsKey("Authorization") OrElse Not rq.Headers("Authorization").StartsWith("AWS4-HMAC-SHA256 Credential=") Then Return Err(403, "AccessDenied")
        Dim bucket As String = Nothing, key = rq.Path.TrimStart("/"c)
        Dim m = Regex.Match(rq.Host, "^(?:s3\.)?(.+)\.s3\.amazonaws\.com$")
        If m.Success Then
            bucket = m.Groups(1).Value
        ElseIf key <> "" Then
            bucket = key.Split("/"c)(0)
            key = key.Substring(bucket.Length).TrimStart("/"c)
        End If
        Dim root = IO.Path.Combine(Data, "s3")
        If bucket Is Nothing Then
            Dim bs = If(Directory.Exists(root), Directory.GetDirectories(root), {})
            Return Xml(200, "<ListAllMyBucketsResult><Owner><ID>standin</ID></Owner><Buckets>" & String.Concat(bs.Select(Function(b) "<Bucket><Name>" & Esc(IO.Path.GetFileName(b)) & "</Name><CreationDate>" & Iso(Directory.GetCreationTime(b)) & "</CreationDate></Bucket>")) & "</Buckets></ListAllMyBucketsResult>")
        End If
        Dim dir = IO.Path.Combine(root, bucket)
        Dim regionFile = IO.Path.Combine(root, bucket & ".region")
        If key = "" AndAlso rq.Has("policy") AndAlso Directory.Exists(dir) Then
            If Regex.Matches(rq.Text, """Effect""\s*:\s*""(?!(Allow|Deny)"")").Count > 0 Then Return Err(400, "MalformedPolicy")
            ' Apart from rejecting an unknown Effect, the policy is stored but never read, so it
            ' grants and denies nothing, unlike S3.
            File.WriteAllBytes(IO.Path.Combine(root, bucket & ".policy"), rq.Body)
            Return New Reply(204)
        End If
        If key = "" AndAlso rq.Method = "PUT" Then
            If Directory.Exists(dir) Then Return Err(409, "BucketAlreadyOwnedByYou")
            Directory.CreateDirectory(dir)
            Dim loc = Regex.Match(rq.Text, "<LocationConstraint>(.*?)</LocationConstraint>")
            File.WriteAllText(regionFile, If(loc.Success, loc.Groups(1).Value, ""))
            Return New Reply(200)
        End If
        If Not Directory.Exists(dir) Then Return Err(404, "NoSuchBucket")
        Dim f = IO.Path.Combine(dir, Uri.EscapeDataString(key))
        If key = "" Then
            If rq.Has("location") Then Return Xml(200, "<LocationConstraint xmlns=""http://s3.amazonaws.com/doc/2006-03-01/"">" & File.ReadAllText(regionFile) & "</LocationConstraint>")
            If rq.Method = "DELETE" Then
                If Directory.GetFiles(dir).Length > 0 Then Return Err(409, "BucketNotEmpty")
                Directory.Delete(dir)
                File.Delete(regionFile)
                File.Delete(IO.Path.Combine(root, bucket & ".policy"))
                Return New Reply(204)
            End If
            If rq.Method = "GET" Then Return List(rq, dir, bucket)
        End If
        If rq.Query("uploadId") IsNot Nothing Then Return Multipart(rq, f)
        Select Case rq.Method
            Case "PUT"
                Dim src = If(rq.Headers.ContainsKey("x-amz-copy-source"), rq.Headers("x-amz-copy-source"), Nothing)
                If src IsNot Nothing Then
                    src = Uri.UnescapeDataString(src).TrimStart("/"c)
                    Dim sb = src.Split("/"c)(0)
                    Dim sf = IO.Path.Combine(root, sb, Uri.EscapeDataString(src.Substring(sb.Length + 1)))
                    If Not File.Exists(sf) Then Return Err(404, "NoSuchKey")
                    File.Copy(sf, f, True)
                    Return Xml(200, "<CopyObjectResult><LastModified>" & Iso(Date.Now) & "</LastModified><ETag>" & Esc(ETag(f)) & "</ETag></CopyObjectResult>")
                End If
                File.WriteAllBytes(f, rq.Body)
                Dim r As New Reply(200)
                r.Headers("ETag") = ETag(f)
                Return r
            Case "POST"
                If rq.Has("uploads") Then
                    Dim id = NewId()
                    Directory.CreateDirectory(IO.Path.Combine(Data, "s3-uploads", id))
                    Return Xml(200, "<InitiateMultipartUploadResult><Bucket>" & Esc(bucket) & "</Bucket><Key>" & Esc(key) & "</Key><UploadId>" & id & "</UploadId></InitiateMultipartUploadResult>")
                End If
            Case "GET", "HEAD"
                ' A Range header is ignored and the whole object is returned with 200, where S3
                ' answers 206 with the requested bytes.
                If Not File.Exists(f) Then Return Err(404, "NoSuchKey")
                Dim r As New Reply(200)
                r.Body = File.ReadAllBytes(f)
                r.Headers("ETag") = ETag(f)
                r.Headers("Content-Type") = "application/octet-stream"
                r.Headers("Last-Modified") = File.GetLastWriteTimeUtc(f).ToString("R")
                Return r
            Case "DELETE"
                File.Delete(f)
                Return New Reply(204)
        End Select
        Return Err(400, "InvalidRequest")
    End Function

    Private Function Multipart(rq As Request, f As String) As Reply
        Dim up = IO.Path.Combine(Data, "s3-uploads", rq.Query("uploadId"))
        If Not Directory.Exists(up) Then Return Err(404, "NoSuchUpload")
        If rq.Method = "PUT" Then
            Dim p = IO.Path.Combine(up, CInt(rq.Query("partNumber")).ToString("D5"))
            File.WriteAllBytes(p, rq.Body)
            Dim r As New Reply(200)
            r.Headers("ETag") = ETag(p)
            Return r
        End If
        ' Completion joins every part stored for the upload in part-number order and ignores the
        ' part list and ETags in the request body; S3 also enforces a 5 MiB minimum part size and
        ' gives a multipart ETag with a -N suffix, which this MD5 of the whole object is not.
        File.WriteAllBytes(f, Directory.GetFiles(up).OrderBy(Function(x) x).SelectMany(Function(x) File.ReadAllBytes(x)).ToArray())
        Directory.Delete(up, True)
        Return Xml(200, "<CompleteMultipartUploadResult><ETag>" & Esc(ETag(f)) & "</ETag></CompleteMultipartUploadResult>")
    End Function

    ''' <summary>ListObjectsV2 with prefix, delimiter and max-keys (continuation by key).</summary>
    Private Function List(rq As Request, dir As String, bucket As String) As Reply
        Dim prefix = If(rq.Query("prefix"), ""), delim = rq.Query("delimiter")
        Dim max = If(rq.Query("max-keys") Is Nothing, 1000, CInt(rq.Query("max-keys")))
        ' The continuation token is simply the last key returned, in plain text, where S3 hands
        ' out an opaque token; start-after and the version 1 marker parameter are ignored.
        Dim after = If(rq.Query("continuation-token"), "")
        Dim keys = Directory.GetFiles(dir).Select(Function(x) Uri.UnescapeDataString(IO.Path.GetFileName(x))).
            Where(Function(k) k.StartsWith(prefix) AndAlso String.CompareOrdinal(k, after) > 0).OrderBy(Function(k) k, StringComparer.Ordinal).ToList()
        Dim contents As New StringBuilder, prefixes As New List(Of String), n = 0, last = ""
        For Each k In keys
            If n >= max Then Exit For
            Dim rest = k.Substring(prefix.Length)
            If Not String.IsNullOrEmpty(delim) AndAlso rest.Contains(delim) Then
                Dim p = prefix & rest.Substring(0, rest.IndexOf(delim) + delim.Length)
                If Not prefixes.Contains(p) Then prefixes.Add(p) : n += 1
            Else
                Dim f = IO.Path.Combine(dir, Uri.EscapeDataString(k))
                contents.Append("<Contents><Key>" & Esc(k) & "</Key><LastModified>" & Iso(File.GetLastWriteTime(f)) & "</LastModified><ETag>" & Esc(ETag(f)) & "</ETag><Size>" & New FileInfo(f).Length & "</Size><StorageClass>STANDARD</StorageClass></Contents>")
                n += 1
            End If
            last = k
        Next
        Dim truncated = keys.Count > 0 AndAlso last <> keys.Last() AndAlso n >= max
        Return Xml(200, "<ListBucketResult xmlns=""http://s3.amazonaws.com/doc/2006-03-01/""><Name>" & Esc(bucket) & "</Name><Prefix>" & Esc(prefix) & "</Prefix><KeyCount>" & n & "</KeyCount><MaxKeys>" & max & "</MaxKeys><IsTruncated>" & truncated.ToString().ToLower() & "</IsTruncated>" &
            If(truncated, "<NextContinuationToken>" & Esc(last) & "</NextContinuationToken>", "") & contents.ToString() &
            String.Concat(prefixes.Select(Function(p) "<CommonPrefixes><Prefix>" & Esc(p) & "</Prefix></CommonPrefixes>")) & "</ListBucketResult>")
    End Function
End Module
