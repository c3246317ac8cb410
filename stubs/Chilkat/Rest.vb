' Stand-in for Chilkat's Rest: REST calls with headers, query parameters, multipart bodies, streamed responses, OAuth2 or AWS SigV4 auth.
Imports System.Text
Imports KV = System.Collections.Generic.KeyValuePair(Of String, String)

Public Class Rest
    Public Property Host As String = ""
    Public Property PartSelector As String = ""
    Public Property LastErrorText As String = ""
    Public Property LastMethodSuccess As Boolean
    Private connHost As String = ""
    Private connPort As Integer
    Private connTls As Boolean
    Private aws As AuthAws
    Private oauth As OAuth2
    Private ReadOnly headers As New List(Of KV)
    Private ReadOnly query As New List(Of KV)
    Private ReadOnly parts As New SortedDictionary(Of String, (Headers As List(Of KV), Body As Byte()))
    Private resp As RespData
    Private sinkStream As Stream
    Private sinkStatus As Integer

    Public ReadOnly Property ResponseStatusCode As Integer
        Get
            Return If(resp Is Nothing, 0, resp.Status)
        End Get
    End Property
    Public ReadOnly Property ResponseStatusText As String
        Get
            Return If(resp Is Nothing, "", resp.StatusText)
        End Get
    End Property
    Public ReadOnly Property NumResponseHeaders As Integer
        Get
            Return If(resp Is Nothing, 0, resp.Headers.Count)
        End Get
    End Property
    Public ReadOnly Property ResponseHeader As String
        Get
            If resp Is Nothing Then Return ""
            Return String.Concat(resp.Headers.Select(Function(h) h.Key & ": " & h.Value & vbCrLf))
        End Get
    End Property
    Public Function ResponseHdrName(i As Integer) As String
        Return resp.Headers(i).Key
    End Function
    Public Function ResponseHdrValue(i As Integer) As String
        Return resp.Headers(i).Value
    End Function
    Public Function ResponseHdrByName(name As String) As String
        Dim v = resp?.Header(name)
        LastMethodSuccess = v IsNot Nothing
        Return v
    End Function

    ''' <summary>
    ''' This only checks that host:port accepts a TCP connection within 10 seconds, then closes it
    ''' again, and autoReconnect is ignored. No connection is kept for later requests, unlike
    ''' Chilkat's Rest, which holds this connection open for the calls that follow.
    ''' </summary>
    Public Function Connect(host As String, port As Integer, tls As Boolean, autoReconnect As Boolean) As Boolean
        connHost = host : connPort = port : connTls = tls
        Try
            Using c As New System.Net.Sockets.TcpClient()
                LastMethodSuccess = c.ConnectAsync(host, port).Wait(10000)
            End Using
        Catch ex As Exception
            LastErrorText = ex.ToString()
            LastMethodSuccess = False
        End Try
        If Not LastMethodSuccess AndAlso LastErrorText = "" Then LastErrorText = "Connect to " & host & ":" & port & " failed"
        Return LastMethodSuccess
    End Function
    ''' <summary>
    ''' This does nothing and ignores maxWaitMs, because no connection is held. Chilkat's Disconnect
    ''' closes the open connection.
    ''' </summary>
    Public Function Disconnect(maxWaitMs As Integer) As Boolean
        Return True
    End Function
    Public Function SetAuthAws(a As AuthAws) As Boolean
        aws = a
        Return True
    End Function
    Public Function SetAuthOAuth2(o As OAuth2) As Boolean
        oauth = o
        Return True
    End Function
    Public Sub ClearAuth()
        aws = Nothing : oauth = Nothing
    End Sub

    Public Function AddHeader(name As String, value As String) As Boolean
        Dim list = If(PartSelector = "", headers, GetPart().Headers)
        list.RemoveAll(Function(h) String.Equals(h.Key, name, StringComparison.OrdinalIgnoreCase))
        list.Add(New KV(name, value))
        Return True
    End Function
    Public Function AddQueryParam(name As String, value As String) As Boolean
        query.Add(New KV(name, value))
        LastMethodSuccess = True
        Return True
    End Function
    Public Function ClearAllHeaders() As Boolean
        headers.Clear()
        Return True
    End Function
    Public Function ClearAllParts() As Boolean
        parts.Clear()
        PartSelector = ""
        Return True
    End Function
    Public Function ClearAllQueryParams() As Boolean
        query.Clear()
        Return True
    End Function

    Private Function GetPart() As (Headers As List(Of KV), Body As Byte())
        If Not parts.ContainsKey(PartSelector) Then parts(PartSelector) = (New List(Of KV), New Byte() {})
        Return parts(PartSelector)
    End Function
    Public Function SetMultipartBodyString(text As String) As Boolean
        parts(PartSelector) = (GetPart().Headers, Encoding.UTF8.GetBytes(text))
        Return True
    End Function
    Public Function SetMultipartBodyBd(bd As BinData) As Boolean
        parts(PartSelector) = (GetPart().Headers, bd.Data)
        Return True
    End Function

    ''' <summary>Sends one request on the connected host; True when a response came back (any status).</summary>
    Private Function Exec(verb As String, path As String, body As Byte(), Optional contentType As String = Nothing) As Boolean
        Dim url = If(connTls, "https://", "http://") & connHost & ":" & connPort & Net.EncodePath(path)
        If query.Count > 0 Then url &= If(path.Contains("?"), "&", "?") & String.Join("&", query.Select(Function(q) Uri.EscapeDataString(q.Key) & "=" & Uri.EscapeDataString(q.Value)))
        Dim h As New List(Of KV)(headers)
        If contentType IsNot Nothing Then
            h.RemoveAll(Function(x) x.Key.ToLower = "content-type")
            h.Add(New KV("Content-Type", contentType))
        End If
        Dim hostHdr = If(Host <> "", Host, If(connPort = 443 OrElse connPort = 80, connHost, connHost & ":" & connPort))
        h.Add(New KV("Host", hostHdr))
        If oauth IsNot Nothing Then h.Add(New KV("Authorization", "Bearer " & oauth.AccessToken))
        If aws IsNot Nothing Then Net.SignAws(aws.AccessKey, aws.SecretKey, aws.Region, aws.ServiceName, verb, url, hostHdr, h, body)
        Dim err As String = ""
        resp = Net.Send(verb, url, h, body, False, err)
        LastMethodSuccess = resp IsNot Nothing
        LastErrorText = If(LastMethodSuccess AndAlso resp.Status < 400, "", Net.ErrorText(resp, err))
        If LastMethodSuccess AndAlso sinkStream IsNot Nothing AndAlso resp.Status = sinkStatus Then sinkStream.WriteSink(resp.Body)
        Return LastMethodSuccess
    End Function

    Private Function Body() As String
        Return If(LastMethodSuccess, resp.BodyStr, Nothing)
    End Function

    Public Function FullRequestNoBody(verb As String, path As String) As String
        Exec(verb, path, Nothing)
        Return Body()
    End Function
    Public Function FullRequestNoBodySb(verb As String, path As String, sb As StringBuilder) As Boolean
        If Exec(verb, path, Nothing) Then sb.SetString(resp.BodyStr)
        Return LastMethodSuccess
    End Function
    Public Function FullRequestNoBodyAsync(verb As String, path As String) As Task
        Return New Task(Function(t)
                            If Not Exec(verb, path, Nothing) Then t.ResultErrorText = LastErrorText
                            Return LastMethodSuccess
                        End Function)
    End Function
    Public Function FullRequestString(verb As String, path As String, bodyText As String) As String
        Exec(verb, path, Encoding.UTF8.GetBytes(bodyText))
        Return Body()
    End Function
    Public Function FullRequestBinary(verb As String, path As String, bodyBytes As Byte()) As String
        Exec(verb, path, bodyBytes)
        Return Body()
    End Function
    Public Function FullRequestStream(verb As String, path As String, s As Stream) As String
        Dim data = s.ReadSource()
        s.NumSent = data.Length
        Exec(verb, path, data)
        Return Body()
    End Function
    Public Function FullRequestSb(verb As String, path As String, reqSb As StringBuilder, respSb As StringBuilder) As Boolean
        If Exec(verb, path, Encoding.UTF8.GetBytes(reqSb.GetAsString())) Then respSb.SetString(resp.BodyStr)
        Return LastMethodSuccess
    End Function
    Public Function FullRequestMultipart(verb As String, path As String) As String
        Dim boundary = "------------" & Guid.NewGuid().ToString("N")
        Dim ms As New IO.MemoryStream
        Dim w = Sub(s As String)
                    Dim b = Encoding.UTF8.GetBytes(s)
                    ms.Write(b, 0, b.Length)
                End Sub
        For Each p In parts.Values
            w("--" & boundary & vbCrLf)
            For Each h In p.Headers
                w(h.Key & ": " & h.Value & vbCrLf)
            Next
            w(vbCrLf)
            ms.Write(p.Body, 0, p.Body.Length)
            w(vbCrLf)
        Next
        w("--" & boundary & "--" & vbCrLf)
        Dim ct = headers.Where(Function(h) h.Key.ToLower = "content-type").Select(Function(h) h.Value).FirstOrDefault()
        Exec(verb, path, ms.ToArray(), If(ct, "multipart/form-data") & "; boundary=" & boundary)
        Return Body()
    End Function

    ''' <summary>
    ''' This sends the request and takes the whole response in the same step. Chilkat's
    ''' SendReqNoBody only sends, and leaves the response to ReadResponseHeader and the body-reading
    ''' calls.
    ''' </summary>
    Public Function SendReqNoBody(verb As String, path As String) As Boolean
        Return Exec(verb, path, Nothing)
    End Function
    Public Function ReadResponseHeader() As Integer
        Return If(resp Is Nothing, -1, resp.Status)
    End Function
    Public Function ReadRespBodyBinary() As Byte()
        LastMethodSuccess = resp IsNot Nothing
        Return resp?.Body
    End Function
    Public Function ReadRespBd(bd As BinData) As Boolean
        If resp IsNot Nothing Then bd.Data = resp.Body
        Return resp IsNot Nothing
    End Function
    Public Function ReadRespSb(sb As StringBuilder) As Boolean
        If resp IsNot Nothing Then sb.SetString(resp.BodyStr)
        Return resp IsNot Nothing
    End Function
    ''' <summary>
    ''' The body was already fully received by the earlier request, so this only copies it into the
    ''' stream, and autoSetCharset is ignored. Chilkat reads the body from the connection at this
    ''' point.
    ''' </summary>
    Public Function ReadRespBodyStreamAsync(s As Stream, autoSetCharset As Boolean) As Task
        Dim r = resp
        Return New Task(Function(t)
                            If r Is Nothing Then t.ResultErrorText = LastErrorText : Return False
                            s.WriteSink(r.Body)
                            Return True
                        End Function)
    End Function
    Public Function RedirectUrl() As Url
        Dim u As New Url
        Dim loc = resp?.Header("Location")
        If loc Is Nothing OrElse Not u.ParseUrl(loc) Then Return Nothing
        Return u
    End Function
    ''' <summary>
    ''' autoSetCharset is ignored. The body is written to the stream only after it has been received
    ''' in full, not while it streams in as with Chilkat.
    ''' </summary>
    Public Function SetResponseBodyStream(expectedStatus As Integer, autoSetCharset As Boolean, s As Stream) As Boolean
        sinkStream = s : sinkStatus = expectedStatus
        Return True
    End Function
    Public Sub ClearResponseBodyStream()
        sinkStream = Nothing
    End Sub
End Class
