' Stand-in for Chilkat's HTTP core: one request over HttpWebRequest, and AWS Signature V4 signing (AuthAws).
Imports System.Net
Imports System.Security.Cryptography
Imports System.Text

Friend Class RespData
    Public Status As Integer
    Public StatusText As String = ""
    Public Headers As New List(Of KeyValuePair(Of String, String))
    Public Body As Byte() = {}

    Public Function Header(name As String) As String
        For Each h In Headers
            If String.Equals(h.Key, name, StringComparison.OrdinalIgnoreCase) Then Return h.Value
        Next
        Return Nothing
    End Function

    Public ReadOnly Property BodyStr As String
        Get
            Return Encoding.UTF8.GetString(Body)
        End Get
    End Property
End Class

Friend Module Net
    ''' <summary>Sends a request (following redirects if asked); Nothing (and err) when no response came back.</summary>
    Public Function Send(method As String, url As String, headers As IEnumerable(Of KeyValuePair(Of String, String)), body As Byte(), follow As Boolean, ByRef err As String) As RespData
        Dim r = Send1(method, url, headers, body, err)
        Dim hops = 0
        While follow AndAlso r IsNot Nothing AndAlso hops < 10 AndAlso {301, 302, 303, 307, 308}.Contains(r.Status) AndAlso r.Header("Location") IsNot Nothing
            Dim nxt As New Uri(New Uri(url), r.Header("Location"))
            If r.Status <= 303 Then method = "GET" : body = Nothing
            If nxt.Host <> New Uri(url).Host Then headers = headers.Where(Function(h) h.Key.ToLower <> "authorization" AndAlso h.Key.ToLower <> "host").ToList()
            url = nxt.AbsoluteUri
            r = Send1(method, url, headers, body, err)
            hops += 1
        End While
        Return r
    End Function

    Private Function Send1(method As String, url As String, headers As IEnumerable(Of KeyValuePair(Of String, String)), body As Byte(), ByRef err As String) As RespData
        Try
            Dim req = CType(WebRequest.Create(url), HttpWebRequest)
            req.Method = method
            req.AllowAutoRedirect = False
            For Each h In headers
                Select Case h.Key.ToLower
                    Case "content-type" : req.ContentType = h.Value
                    Case "host" : req.Host = h.Value
                    Case "accept" : req.Accept = h.Value
                    Case "user-agent" : req.UserAgent = h.Value
                    Case "content-length", "connection", "expect"
                    Case Else : req.Headers.Set(h.Key, h.Value)
                End Select
            Next
            If body IsNot Nothing AndAlso method <> "GET" AndAlso method <> "HEAD" Then
                req.ContentLength = body.Length
                Using s = req.GetRequestStream()
                    s.Write(body, 0, body.Length)
                End Using
            End If
            Dim resp As HttpWebResponse
            Try
                resp = CType(req.GetResponse(), HttpWebResponse)
            Catch ex As WebException When ex.Response IsNot Nothing
                resp = CType(ex.Response, HttpWebResponse)
            End Try
            Dim r As New RespData With {.Status = resp.StatusCode, .StatusText = resp.StatusDescription}
            For Each k As String In resp.Headers.AllKeys
                r.Headers.Add(New KeyValuePair(Of String, String)(k, resp.Headers(k)))
            Next
            Using s = resp.GetResponseStream(), ms As New IO.MemoryStream()
                If s IsNot Nothing AndAlso method <> "HEAD" Then s.CopyTo(ms)
                r.Body = ms.ToArray()
            End Using
            resp.Close()
            err = ""
            Return r
        Catch ex As Exception
            err = method & " " & url & ": " & ex.ToString()
            Return Nothing
        End Try
    End Function

    Public Function ErrorText(r As RespData, err As String) As String
        If r Is Nothing Then Return err
        Return "HTTP " & r.Status & " " & r.StatusText & vbCrLf & r.BodyStr
    End Function

    ''' <summary>Encodes a path as sent: keeps unreserved characters, "/", ":" and existing %XX escapes; the query part stays as given.</summary>
    Public Function EncodePath(p As String) As String
        Dim q = p.IndexOf("?"c)
        If q >= 0 Then Return EncodePath(p.Substring(0, q)) & p.Substring(q)
        Dim sb As New System.Text.StringBuilder
        For Each b In Encoding.UTF8.GetBytes(p)
            Dim c = ChrW(b)
            If b < 128 AndAlso (Char.IsLetterOrDigit(c) OrElse "-_.~/:%@!$&'()*+,;=".IndexOf(c) >= 0) Then
                sb.Append(c)
            Else
                sb.Append("%" & b.ToString("X2"))
            End If
        Next
        Return sb.ToString()
    End Function

    Public Function Rfc3986(s As String) As String
        Return Uri.EscapeDataString(s)
    End Function

    Public Function Hex(b As Byte()) As String
        Return BitConverter.ToString(b).Replace("-", "").ToLower()
    End Function

    Private Function Hmac(key As Byte(), s As String) As Byte()
        Using h As New HMACSHA256(key)
            Return h.ComputeHash(Encoding.UTF8.GetBytes(s))
        End Using
    End Function

    ''' <summary>Adds x-amz-date, x-amz-content-sha256 and the AWS Signature V4 Authorization header.</summary>
    Public Sub SignAws(accessKey As String, secretKey As String, region As String, service As String, method As String, url As String, host As String, headers As List(Of KeyValuePair(Of String, String)), body As Byte())
        If String.IsNullOrEmpty(region) Then region = "us-east-1"
        If String.IsNullOrEmpty(service) Then service = "s3"
        Dim u As New Uri(url)
        Dim now = DateTime.UtcNow
        Dim amzDate = now.ToString("yyyyMMdd'T'HHmmss'Z'")
        Dim day = now.ToString("yyyyMMdd")
        Dim payload As String
        Using sha = SHA256.Create()
            payload = Hex(sha.ComputeHash(If(body, New Byte() {})))
        End Using
        headers.RemoveAll(Function(h) h.Key.ToLower = "x-amz-date" OrElse h.Key.ToLower = "x-amz-content-sha256" OrElse h.Key.ToLower = "authorization")
        headers.Add(New KeyValuePair(Of String, String)("x-amz-date", amzDate))
        headers.Add(New KeyValuePair(Of String, String)("x-amz-content-sha256", payload))
        Dim signed As New SortedDictionary(Of String, String)(StringComparer.Ordinal)
        signed("host") = If(String.IsNullOrEmpty(host), If(u.IsDefaultPort, u.Host, u.Host & ":" & u.Port), host)
        For Each h In headers
            Dim k = h.Key.ToLower
            If k.StartsWith("x-amz-") OrElse k = "content-type" Then signed(k) = h.Value.Trim()
        Next
        Dim query = u.Query.TrimStart("?"c).Split({"&"c}, StringSplitOptions.RemoveEmptyEntries).
            Select(Function(p)
                       Dim kv = p.Split({"="c}, 2)
                       Return Rfc3986(Uri.UnescapeDataString(kv(0))) & "=" & If(kv.Length > 1, Rfc3986(Uri.UnescapeDataString(kv(1))), "")
                   End Function).OrderBy(Function(p) p, StringComparer.Ordinal)
        Dim signedNames = String.Join(";", signed.Keys)
        Dim canonical = method & vbLf & u.AbsolutePath & vbLf & String.Join("&", query) & vbLf &
            String.Concat(signed.Select(Function(h) h.Key & ":" & h.Value & vbLf)) & vbLf & signedNames & vbLf & payload
        Dim scope = day & "/" & region & "/" & service & "/aws4_request"
        Dim toSign As String
        Using sha = SHA256.Create()
            toSign = "AWS4-HMAC-SHA256" & vbLf & amzDate & vbLf & scope & vbLf & Hex(sha.ComputeHash(Encoding.UTF8.GetBytes(canonical)))
        End Using
        Dim k2 = Hmac(Hmac(Hmac(Hmac(Encoding.UTF8.GetBytes("AWS4" & secretKey), day), region), service), "aws4_request")
        headers.Add(New KeyValuePair(Of String, String)("Authorization", "AWS4-HMAC-SHA256 Credential=" & accessKey & "/" & scope & ", SignedHeaders=" & signedNames & ", Signature=" & Hex(Hmac(k2, toSign))))
    End Sub
End Module
