' Stand-in for Chilkat's Http, HttpRequest and HttpResponse: HTTP(S) over HttpWebRequest, S3 object calls signed with AWS SigV4.
Imports System.Text
Imports KV = System.Collections.Generic.KeyValuePair(Of String, String)

Public Class HttpResponse
    Friend R As RespData
    Friend Sub New(r As RespData)
        Me.R = r
    End Sub
    Public ReadOnly Property BodyStr As String
        Get
            Return R.BodyStr
        End Get
    End Property
    Public ReadOnly Property StatusCode As Integer
        Get
            Return R.Status
        End Get
    End Property
    Public Function GetHeaderField(name As String) As String
        Return R.Header(name)
    End Function
End Class

Public Class HttpRequest
    Public Property HttpVerb As String = "GET"
    Public Property Path As String = "/"
    Public Property ContentType As String = ""
    Public Property LastErrorText As String = ""
    Friend Headers As New List(Of KV)
    Friend Params As New List(Of KV)
    Friend Body As Byte()

    Public Sub AddHeader(name As String, value As String)
        Headers.RemoveAll(Function(h) String.Equals(h.Key, name, StringComparison.OrdinalIgnoreCase))
        Headers.Add(New KV(name, value))
    End Sub
    Public Sub AddParam(name As String, value As String)
        Params.Add(New KV(name, value))
    End Sub
    Public Function LoadBodyFromBd(bd As BinData) As Boolean
        Body = bd.Data
        Return True
    End Function
    Public Function LoadBodyFromString(body As String, charset As String) As Boolean
        Me.Body = Encoding.GetEncoding(If(String.IsNullOrEmpty(charset), "utf-8", charset)).GetBytes(body)
        Return True
    End Function
    Public Function StreamChunkFromFile(path As String, offset As String, numBytes As String) As Boolean
        Try
            Body = Stream.ReadChunk(path, CLng(offset), CInt(numBytes))
            Return True
        Catch ex As Exception
            LastErrorText = ex.Message
            Return False
        End Try
    End Function
End Class

Public Class Http
    Public Property AwsAccessKey As String = ""
    Public Property AwsSecretKey As String = ""
    Public Property AwsRegion As String = "us-east-1"
    Public Property AwsEndpoint As String = "s3.amazonaws.com"
    Public Property AuthToken As String = ""
    Public Property KeepResponseBody As Boolean
    Public Property FollowRedirects As Boolean = True
    Public Property LastMethodSuccess As Boolean
    Public Property LastErrorText As String = ""
    Public Property LastStatus As Integer
    Private ReadOnly reqHeaders As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
    Private ReadOnly urlVars As New Dictionary(Of String, String)

    Public Sub SetRequestHeader(name As String, value As String)
        reqHeaders(name) = value
    End Sub
    Public Sub ClearHeaders()
        reqHeaders.Clear()
    End Sub
    Public Function SetUrlVar(name As String, value As String) As Boolean
        urlVars(name) = value
        Return True
    End Function
    Public Function CloseAllConnections() As Boolean
        Return True
    End Function

    ''' <summary>Sends a request; LastMethodSuccess is True when a response came back with a status under 400.</summary>
    Private Function Exec(method As String, url As String, body As Byte(), contentType As String, Optional extra As List(Of KV) = Nothing) As RespData
        For Each v In urlVars
            url = url.Replace("{$" & v.Key & "}", v.Value)
        Next
        Dim h As New List(Of KV)(reqHeaders)
        If extra IsNot Nothing Then h.AddRange(extra)
        If AuthToken <> "" Then h.Add(New KV("Authorization", "Bearer " & AuthToken))
        If Not String.IsNullOrEmpty(contentType) Then h.Add(New KV("Content-Type", contentType))
        Dim err As String = ""
        Dim r = Net.Send(method, url, h, body, FollowRedirects, err)
        LastStatus = If(r Is Nothing, 0, r.Status)
        LastMethodSuccess = r IsNot Nothing AndAlso r.Status < 400
        LastErrorText = If(LastMethodSuccess, "", Net.ErrorText(r, err))
        Return r
    End Function

    Private Function Resp(r As RespData) As HttpResponse
        If r Is Nothing Then Return Nothing
        LastMethodSuccess = True
        Return New HttpResponse(r)
    End Function

    Public Function QuickGetStr(url As String) As String
        Dim r = Exec("GET", url, Nothing, Nothing)
        Return r?.BodyStr
    End Function
    Public Function QuickGetObj(url As String) As HttpResponse
        Return Resp(Exec("GET", url, Nothing, Nothing))
    End Function
    Public Function QuickGetSb(url As String, sb As StringBuilder) As Boolean
        Dim r = Exec("GET", url, Nothing, Nothing)
        If r IsNot Nothing Then sb.SetString(r.BodyStr)
        Return LastMethodSuccess
    End Function
    Public Function QuickDeleteStr(url As String) As String
        Return Exec("DELETE", url, Nothing, Nothing)?.BodyStr
    End Function
    Public Function PostJson(url As String, json As String) As HttpResponse
        Return PostJson2(url, "application/json", json)
    End Function
    Public Function PostJson2(url As String, contentType As String, json As String) As HttpResponse
        Return Resp(Exec("POST", url, Encoding.UTF8.GetBytes(json), contentType))
    End Function
    Public Function PostJson3(url As String, contentType As String, json As JsonObject) As HttpResponse
        Return PostJson2(url, contentType, json.Emit())
    End Function
    Public Function PostUrlEncoded(url As String, req As HttpRequest) As HttpResponse
        Dim body = String.Join("&", req.Params.Select(Function(p) Uri.EscapeDataString(p.Key) & "=" & Uri.EscapeDataString(p.Value)))
        Return Resp(Exec("POST", url, Encoding.UTF8.GetBytes(body), "application/x-www-form-urlencoded", req.Headers))
    End Function
    Public Function SynchronousRequest(host As String, port As Integer, ssl As Boolean, req As HttpRequest) As HttpResponse
        Dim url = If(ssl, "https://", "http://") & host & ":" & port & Net.EncodePath(req.Path)
        Return Resp(Exec(req.HttpVerb, url, req.Body, req.ContentType, req.Headers))
    End Function
    Public Function DownloadBd(url As String, bd As BinData) As Boolean
        Dim r = Exec("GET", url, Nothing, Nothing)
        LastMethodSuccess = r IsNot Nothing AndAlso r.Status >= 200 AndAlso r.Status < 300
        If LastMethodSuccess Then bd.Data = r.Body
        Return LastMethodSuccess
    End Function

    ' ---- Amazon S3 (virtual-hosted style: https://<bucket>.<AwsEndpoint>/<key>) ----
    Private Function S3(method As String, bucket As String, key As String, body As Byte(), contentType As String) As RespData
        Dim host = If(String.IsNullOrEmpty(bucket), AwsEndpoint, bucket & "." & AwsEndpoint)
        Dim url = "https://" & host & "/" & Net.EncodePath(If(key, "").TrimStart("/"c))
        Dim h As New List(Of KV)
        If Not String.IsNullOrEmpty(contentType) Then h.Add(New KV("Content-Type", contentType))
        Net.SignAws(AwsAccessKey, AwsSecretKey, AwsRegion, "s3", method, url, host, h, body)
        Return Exec(method, url, body, Nothing, h)
    End Function

    Public Function S3_FileExists(bucket As String, key As String) As Integer
        Dim r = S3("HEAD", bucket, key, Nothing, Nothing)
        If r Is Nothing Then Return -1
        If r.Status = 200 Then Return 1
        Return If(r.Status = 404, 0, -1)
    End Function
    Public Function S3_UploadString(content As String, charset As String, contentType As String, bucket As String, key As String) As Boolean
        Dim enc = If(String.IsNullOrEmpty(charset), Encoding.UTF8, Encoding.GetEncoding(charset))
        S3("PUT", bucket, key, enc.GetBytes(content), contentType)
        Return LastMethodSuccess
    End Function
    Public Function S3_DeleteObject(bucket As String, key As String) As Boolean
        S3("DELETE", bucket, key, Nothing, Nothing)
        Return LastMethodSuccess
    End Function
    Public Function S3_ListBuckets() As String
        Return S3("GET", "", "", Nothing, Nothing)?.BodyStr
    End Function

    Private Function S3Task(method As String, bucket As String, key As String, body As Func(Of Byte()), contentType As String, done As Func(Of RespData, Object)) As Task
        Return New Task(Function(t)
                            Dim r = S3(method, bucket, key, body(), contentType)
                            If Not LastMethodSuccess Then t.ResultErrorText = LastErrorText : Return Nothing
                            Return done(r)
                        End Function)
    End Function
    Public Function S3_UploadBytesAsync(bytes As Byte(), contentType As String, bucket As String, key As String) As Task
        Return S3Task("PUT", bucket, key, Function() bytes, contentType, Function(r) True)
    End Function
    Public Function S3_UploadFileAsync(localPath As String, contentType As String, bucket As String, key As String) As Task
        Return S3Task("PUT", bucket, key, Function() IO.File.ReadAllBytes(localPath), contentType, Function(r) True)
    End Function
    Public Function S3_DownloadBytesAsync(bucket As String, key As String) As Task
        Return S3Task("GET", bucket, key, Function() Nothing, Nothing, Function(r) r.Body)
    End Function
    Public Function S3_DownloadFileAsync(bucket As String, key As String, localPath As String) As Task
        Return S3Task("GET", bucket, key, Function() Nothing, Nothing, Function(r)
                                                                          IO.File.WriteAllBytes(localPath, r.Body)
                                                                          Return True
                                                                      End Function)
    End Function
End Class
